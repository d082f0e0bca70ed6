''' <summary>
''' Changes the staff through Shift+F1 by answering the chooser, password and message dialogs in
''' order, then restarts the form to check that the choice was saved; the settings file is restored
''' afterwards so later tests see the original staff.
''' </summary>
Public Class StaffTests

    Private Shared Function Choose(ByVal lngCD As Long) As Func(Of Form, Boolean)
        Return Function(f)
                   If TypeOf f IsNot frmMASTER_GET.mfrmMASTER_GET Then Return False
                   For Each itm As ListViewItem In CType(f.Controls.Find("lvwMaster", True)(0), ListView).Items
                       ' Selects only the item whose code equals lngCD; CLng throws if an item's
                       ' text is not a number.
                       itm.Selected = (CLng(itm.Text) = lngCD)
                   Next
                   CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                   Return True
               End Function
    End Function

    Private Shared Function Enter(ByVal strPassWord As String) As Func(Of Form, Boolean)
        Return Function(f)
                   If TypeOf f IsNot frmPASSWORD_IN.mfrmPASSWORD_IN Then Return False
                   f.Controls.Find("txtPassWord", True)(0).Text = strPassWord
                   CType(f.Controls.Find("btnOK", True)(0), Button).PerformClick()
                   Return True
               End Function
    End Function

    Private Shared Function CloseMessage(ByVal f As Form) As Boolean
        If Not f.GetType().Name.Contains("MessageBox") Then Return False
        f.Close()
        Return True
    End Function

    <Fact>
    Public Sub Staff_change_asks_the_password_until_it_is_right_and_the_next_start_keeps_the_staff()
        Dim bytSettings = File.ReadAllBytes(SettingsFile)
        Try
            Dim frm = StartForm()
            ' The wrong password 9999 is expected to bring a message and then a second round of
            ' choosing, so five steps are queued in that order.
            Dim steps = Answer(Choose(2), Enter("9999"), AddressOf CloseMessage, Choose(2), Enter("1234"))

            Press(frm, Keys.ShiftKey)
            Press(frm, Keys.F1)

            ' An empty queue shows that every expected dialog appeared and was answered.
            Assert.Empty(steps)
            Assert.Equal({"00002", "佐藤 花子"}, {frm.CntHP.mcntHP_NAME(8), frm.CntHP.mcntHP_NAME(9)})
            frm.Close()

            frm = StartForm()
            Assert.Equal("佐藤 花子", frm.CntHP.mcntHP_NAME(9))
            Assert.Equal(1, gintIni担当Level)
            frm.Close()
        Finally
            File.WriteAllBytes(SettingsFile, bytSettings)
        End Try
    End Sub

End Class
