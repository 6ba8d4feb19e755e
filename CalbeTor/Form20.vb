''' <summary>
''' Closes on one button, and on load attaches one click handler across the form and all its nested
''' controls, so a click anywhere turns off always-on-top; it also gets its icon and fonts from
''' hdstart.
''' </summary>
Public Class Form20
    Private Sub HdButton13_Click(sender As Object, e As EventArgs) Handles HdButton13.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Recurses into each container, so only controls present when this runs get the handler.
    ''' </summary>
    Private Sub AddClickHandler(parentControl As Control)
        ' 为父控件添加事件处理程序
        AddHandler parentControl.MouseClick, AddressOf Control_MouseClick

        ' 遍历父控件下的所有子控件
        For Each childControl As Control In parentControl.Controls
            ' 为子控件添加事件处理程序
            AddHandler childControl.MouseClick, AddressOf Control_MouseClick

            ' 如果子控件包含其他控件，则递归调用此方法
            If childControl.HasChildren Then
                AddClickHandler(childControl)
            End If
        Next
    End Sub

    Private Sub Control_MouseClick(sender As Object, e As MouseEventArgs)
        ' Nothing here sets TopMost back to True.
        Me.TopMost = False
    End Sub

    Private Sub Form20_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Runs before the icon and font setup.
        AddClickHandler(Me)
        Dim starter As New hdstart
        Me.Icon = starter.GETicon()
        starter.SetSmoothFontForControls(Me)
    End Sub
End Class
