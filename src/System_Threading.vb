Option Explicit On

Module System_Threading

    Public mLength As Single, mTGT As Single

    ''' <summary>
    ''' Invoke blocks until the empty delegate runs at Background priority. Background is below
    ''' input and render, so pending higher-priority work, including screen refresh, runs first.
    ''' </summary>
    Public Sub DoEvents()
        System.Windows.Application.Current.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Background,
                                                             New System.Threading.ThreadStart(AddressOf DoNothing))
    End Sub
    Public Sub DoNothing()
    End Sub
    ' The priority of the dispatcher queue items can be adjusted to Background, so 
    ' that events already queued on the dispatcher are processed before retuning from DoEvents.

End Module
