<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    <Fact>
    Public Sub MainFormOpensAtStepZero()
        Using form As New MainForm
            form.Show()
            Application.DoEvents()
            ' Panel1's first four controls are インプット, 推計, 表示 and 保存 in that order, as Steps reads
            ' them, and only インプット starts enabled.
            Dim buttons = form.Panel1.Controls
            Assert.True(buttons(0).Enabled)
            Assert.False(buttons(1).Enabled)
            Assert.False(buttons(2).Enabled)
            Assert.False(buttons(3).Enabled)
            Assert.Equal("点検データを入力して下さい．", form.lb_State.Text)
            Assert.False(form.Chart_Stay.Visible)
        End Using
    End Sub
End Class
