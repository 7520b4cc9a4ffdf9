Imports System.Windows.Media.Animation
Imports System.Windows.Threading
Imports Ionic.Zip
Imports System.Windows.Markup.XamlReader
Imports System.Windows.Markup
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports System.Threading.Thread
Imports System.Windows.Controls
Imports System.Data.SqlClient


Imports System.Windows
Imports System.Windows.Controls.Primitives

Partial Public Class w_Season

    Inherits System.Windows.Window


End Class
