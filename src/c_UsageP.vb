' Holds six Integer counts as properties, each a plain get and set over its own private backing
' field, plus a public ID field. No property validates, derives or links its value to another.
Imports System.Windows.Controls
Imports System.Deployment.Application

Public Class c_UsageP
    Private mVarGS As Integer
    Public Property VarGS() As Integer
        Get
            Return mVarGS
        End Get
        Set(value As Integer)
            mVarGS = value
        End Set
    End Property
    Private mGS As Integer
    ''' <summary>
    ''' Setters store any value as given, negatives included.
    ''' </summary>
    Public Property GS() As Integer
        Get
            Return mGS
        End Get
        Set(value As Integer)
            mGS = value
        End Set
    End Property
    Private mIP As Integer
    Public Property IP() As Integer
        Get
            Return mIP
        End Get
        Set(value As Integer)
            mIP = value
        End Set
    End Property
    Private mVarIP As Integer
    Public Property VarIP() As Integer
        Get
            Return mVarIP
        End Get
        Set(value As Integer)
            mVarIP = value
        End Set
    End Property
    Private mActGS As Integer
    Public Property ActGS() As Integer
        Get
            Return mActGS
        End Get
        Set(value As Integer)
            mActGS = value
        End Set
    End Property
    Private mActIP As Integer
    Public Property ActIP() As Integer
        Get
            Return mActIP
        End Get
        Set(value As Integer)
            mActIP = value
        End Set
    End Property
    ''' <summary>
    ''' ID is a field rather than a property, so WPF binding paths cannot reach it as they can the
    ''' others.
    ''' </summary>
    Public ID As Integer

End Class
