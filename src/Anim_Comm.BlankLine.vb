Imports System.Windows
Imports System.Windows.Controls

Partial Module Anim_Comm

    ''' <summary>
    ''' An empty line in the chartbook, to set the next entry apart.
    ''' </summary>
    Public Sub AddBlankLine()
        If glGame(glData.RTSGame).Auto Then Exit Sub
        Dim TB As New TextBlock
        TB.Height = GetFontSize(10, False) / 2
        glSeasonW.stk_Chartbook.Children.Add(TB)
        glSeasonW.sv_Chartbook.ScrollToBottom()
    End Sub

End Module
