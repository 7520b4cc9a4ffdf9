Imports System.Runtime.CompilerServices
Imports Ionic.Zip
Imports System.Xml.Serialization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Threading

Partial Public Class w_Season
    Inherits Window

#Region "season-form-global-varaibles"

#End Region

End Class
