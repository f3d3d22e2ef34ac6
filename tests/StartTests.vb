Public Class StartTests

    <Fact>
    Public Sub FirstStartMakesTheDatabaseAndListsTheDefaultBlacklists()
        Dim Form = Program.Start(True)
        Try
            OnUI(Sub()
                     Assert.True(Form.StartCompleted)
                     Assert.Equal(4, Form.DNSBLList.Items.Count)
                     Assert.Equal("dnsbl.sorbs.net", Form.DNSBLList.Items("SORBS").SubItems(1).Text)
                 End Sub)
            Assert.Equal(6L, Query("Select Count(*) From sqlite_master where type = 'table'"))
            Assert.Equal(4L, Query("Select Count(*) From DNSBL"))
        Finally
            Program.Close(Form)
        End Try
    End Sub

End Class
