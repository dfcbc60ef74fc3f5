Option Strict Off
Option Explicit On

Imports C1.Win.C1Chart

Partial Public Class RoChart
    Inherits C1Chart

#Region "Roller"

    ''' <summary>Shows the roller line at the middle of the plot area.</summary>
    Private Sub ShowRoller()
        Dim r As Rectangle = PlotRectangle()
        RollerXPos = r.Left + r.Width \ 2
        MenuItemShowRoller.Checked = True
        Me.Invalidate()
    End Sub

    Private Sub HideRoller()
        MenuItemShowRoller.Checked = False
        Me.Invalidate()
    End Sub

#End Region

End Class
