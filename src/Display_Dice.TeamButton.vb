Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Partial Module Display_Dice

    ''' <summary>
    ''' Stands in for a team's logo among the option buttons when it has none: the team's short name
    ''' in its colours, with the logo's hover and click (the batting side's roster and bullpen, or
    ''' the fielding side's substitutions).
    ''' </summary>
    Public Function TeamButton(ByVal iTeam As Integer) As Border
        Dim b As New Border
        ' Colours are read with the opposite side's index, so side 0 takes entry 1 of its team's
        ' colour arrays and side 1 takes entry 0; the same fore colour paints both the outline and
        ' the text.
        Dim lBack As Long = glTeamsDB(glGA(glData.RTSGame).Team(iTeam).id).BackColour(1 - iTeam)
        Dim lFore As Long = glTeamsDB(glGA(glData.RTSGame).Team(iTeam).id).ForeColour(1 - iTeam)
        With b
            .Background = New SolidColorBrush(Color.FromRgb(fRGB_R(lBack), fRGB_G(lBack), fRGB_B(lBack)))
            .BorderBrush = New SolidColorBrush(Color.FromRgb(fRGB_R(lFore), fRGB_G(lFore), fRGB_B(lFore)))
            .BorderThickness = New Thickness(2)
            .CornerRadius = New CornerRadius(4)
            .Margin = New Thickness(1)
            ' Sized from the window height when the button is made, so a later resize leaves it as
            ' built.
            .Height = glSeasonW.ActualHeight / 25
            .VerticalAlignment = VerticalAlignment.Center
        End With
        Dim tb As New TextBlock
        With tb
            ' The padding spaces keep the short name clear of the rounded, two-pixel outline.
            .Text = " " & fGetNameTShort(glGA(glData.RTSGame).Team(iTeam).id) & " "
            .Foreground = New SolidColorBrush(Color.FromRgb(fRGB_R(lFore), fRGB_G(lFore), fRGB_B(lFore)))
            .FontSize = GetFontSize(11, False)
            .FontWeight = FontWeights.Bold
            .VerticalAlignment = VerticalAlignment.Center
        End With
        b.Child = tb
        ' Which handlers are attached depends on whether iTeam is batting at the moment the button
        ' is made.
        If iTeam = glGame(glData.RTSGame).Bat Then
            AddHandler b.MouseEnter, AddressOf BatEnter
            AddHandler b.MouseDown, AddressOf BatFullSubs
            ' An error while building the tooltip is swallowed, so the button is still returned,
            ' just without a tooltip.
            Try
                If glUserOptions.ToolTips Then b.ToolTip = GetToolTip("Display Roster", "Left click to display batting team's roster and bullpen.", "", "")
            Catch
            End Try
        Else
            AddHandler b.MouseEnter, AddressOf PitchEnter
            AddHandler b.MouseDown, AddressOf Display_SubsNew.ShowFullSubs
            Try
                If glUserOptions.ToolTips Then b.ToolTip = GetToolTip("Substitutions", "Left click to make fielding team substitutions.", "", "")
            Catch
            End Try
        End If
        Return b
    End Function

End Module
