' Job 4: the main window after login.
Public Class MainWindowTests

    <Fact>
    Public Sub Menu_items_switch_the_tabs()
        Ui.LoggedIn(Sub(m)
                        m.tlsMenuFunc03.PerformClick()
                        Assert.Equal(2, m.utbMain.SelectedTab.Index)
                        Assert.False(m.tlsMenuFunc03.Enabled)
                    End Sub)
    End Sub
End Class
