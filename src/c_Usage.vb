Imports System.Windows.Controls
Imports System.Deployment.Application

''' <summary>
''' These are per-ID counters that start at 0 and take any Integer. Nothing here keeps TotG equal to
''' the sum of the position counters, or keeps the Var and Act values in step.
''' </summary>
Public Class c_Usage
    ''' <summary>
    ''' Each property below is a bare get and set over its own private field. There is no range
    ''' check and no change notification, since the class does not implement INotifyPropertyChanged,
    ''' so a bound view is not refreshed when code changes a value.
    ''' </summary>
    Private mVarG As Integer
    Public Property VarG() As Integer
        Get
            Return mVarG
        End Get
        Set(value As Integer)
            mVarG = value
        End Set
    End Property
    ''' <summary>
    ''' TotG is stored, not computed, so reading it never sums the position counters. For example,
    ''' with C = 3 and SS = 2 and TotG never set, TotG still reads 0.
    ''' </summary>
    Private mTotG As Integer
    Public Property TotG() As Integer
        Get
            Return mTotG
        End Get
        Set(value As Integer)
            mTotG = value
        End Set
    End Property
    ''' <summary>
    ''' C through DH are nine separate position counters. A caller that records a game at one
    ''' position must update every related counter itself, in whatever order it needs.
    ''' </summary>
    Private mC As Integer
    Public Property C() As Integer
        Get
            Return mC
        End Get
        Set(value As Integer)
            mC = value
        End Set
    End Property
    Private mB1 As Integer
    Public Property B1() As Integer
        Get
            Return mB1
        End Get
        Set(value As Integer)
            mB1 = value
        End Set
    End Property
    Private mB2 As Integer
    Public Property B2() As Integer
        Get
            Return mB2
        End Get
        Set(value As Integer)
            mB2 = value
        End Set
    End Property
    Private mB3 As Integer
    Public Property B3() As Integer
        Get
            Return mB3
        End Get
        Set(value As Integer)
            mB3 = value
        End Set
    End Property
    Private mSS As Integer
    Public Property SS() As Integer
        Get
            Return mSS
        End Get
        Set(value As Integer)
            mSS = value
        End Set
    End Property
    Private mLF As Integer
    Public Property LF() As Integer
        Get
            Return mLF
        End Get
        Set(value As Integer)
            mLF = value
        End Set
    End Property
    Private mCF As Integer
    Public Property CF() As Integer
        Get
            Return mCF
        End Get
        Set(value As Integer)
            mCF = value
        End Set
    End Property
    Private mRF As Integer
    Public Property RF() As Integer
        Get
            Return mRF
        End Get
        Set(value As Integer)
            mRF = value
        End Set
    End Property
    Private mDH As Integer
    Public Property DH() As Integer
        Get
            Return mDH
        End Get
        Set(value As Integer)
            mDH = value
        End Set
    End Property
    ''' <summary>
    ''' With VB's default integer overflow checking, adding 1 to a counter already at
    ''' Integer.MaxValue (2147483647) throws OverflowException rather than wrapping to a negative
    ''' number.
    ''' </summary>
    Private mPA As Integer
    Public Property PA() As Integer
        Get
            Return mPA
        End Get
        Set(value As Integer)
            mPA = value
        End Set
    End Property
    Private mVarPA As Integer
    Public Property VarPA() As Integer
        Get
            Return mVarPA
        End Get
        Set(value As Integer)
            mVarPA = value
        End Set
    End Property
    ''' <summary>
    ''' ActG, like every counter here, reads 0 before anything sets it, so a 0 does not tell an
    ''' unset counter apart from one counted as none.
    ''' </summary>
    Private mActG As Integer
    Public Property ActG() As Integer
        Get
            Return mActG
        End Get
        Set(value As Integer)
            mActG = value
        End Set
    End Property
    Private mActPA As Integer
    Public Property ActPA() As Integer
        Get
            Return mActPA
        End Get
        Set(value As Integer)
            mActPA = value
        End Set
    End Property
    ''' <summary>
    ''' ID is a public field, not a property, so WPF data binding cannot bind to it.
    ''' </summary>
    Public ID As Integer

End Class
