''' <summary>
''' Subclasses DataGrid so that column borders cannot be dragged. Mouse moves, presses and
''' double-clicks that hit-test on a column-resize area are dropped before reaching the base
''' handlers. Double-click carries no coordinates, so it converts the current cursor position to
''' client coordinates instead.
''' </summary>
Public Class DataGridWithoutResizeColumn
    Inherits DataGrid
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim hti As DataGrid.HitTestInfo = Me.HitTest(New Point(e.X, e.Y))
        If hti.Type = DataGrid.HitTestType.ColumnResize Then Return
        MyBase.OnMouseMove(e)
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        Dim hti As DataGrid.HitTestInfo = Me.HitTest(New Point(e.X, e.Y))
        If hti.Type = DataGrid.HitTestType.ColumnResize Then Return
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
        Dim hti As DataGrid.HitTestInfo = Me.HitTest(Me.PointToClient(MousePosition))
        If hti.Type = DataGrid.HitTestType.ColumnResize Then Return
        MyBase.OnDoubleClick(e)
    End Sub
End Class
