''' <summary>
''' History of the chart's views for zoom back and next. A view holds Min, Max and Auto of the
''' X, Y and Y2 axes (index 0, 1, 2); the default view has every axis automatic.
''' </summary>
Friend Class clZoom

    Public Class View
        Public Min(2) As Double
        Public Max(2) As Double
        Public Auto() As Boolean = {True, True, True}
    End Class

    Private ReadOnly Previous As New Stack(Of View)
    Private ReadOnly Following As New Stack(Of View)
    Public DefaultView As Boolean = True

    Public ReadOnly Property PreviousViewCount() As Integer
        Get
            Return Previous.Count
        End Get
    End Property

    Public ReadOnly Property NextViewCount() As Integer
        Get
            Return Following.Count
        End Get
    End Property

    ''' <summary>Keeps the view that is left for a new one; the next views are dropped.</summary>
    Public Sub Leave(ByVal Current As View)
        Previous.Push(Current)
        Following.Clear()
    End Sub

    Public Function Back(ByVal Current As View) As View
        Following.Push(Current)
        Return Previous.Pop()
    End Function

    Public Function [Next](ByVal Current As View) As View
        Previous.Push(Current)
        Return Following.Pop()
    End Function

    Public Sub Reset()
        Previous.Clear()
        Following.Clear()
        DefaultView = True
    End Sub

End Class
