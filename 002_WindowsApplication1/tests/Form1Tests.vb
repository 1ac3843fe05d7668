' Clicks the buttons of a shown Form1 with a key set in NOX2_KEYS.
Public Class Form1Tests

    <Fact()>
    Public Sub TestButtonRunsEveryStepWithTheUid()
        ' Set process-wide before the form exists; the text before the equals sign is the uid that
        ' the GUID line must echo.
        Environment.SetEnvironmentVariable("NOX2_KEYS", "0123456789ABCDEF=YOUR_NOX_PASSWORD")
        Using form As New Form1
            form.Show()
            CType(form.Controls("Button1"), Button).PerformClick()
            Dim lines() As Object = CType(form.Controls("lstboxMsg"), ListBox).Items.Cast(Of Object).ToArray()
            ' Order matters: there is one line per step, and the 16-character uid is followed by
            ' 16 NUL characters, 32 in all.
            Assert.Equal(New Object() {"Find 1 Nox Keys!", "GUID:0123456789ABCDEF" & New String(ChrW(0), 16),
                "Open Key Successfuflly!", "Write Memory Successfuflly!", "Read Memory Successfuflly!",
                "Write storage Successfuflly!", "Read storage Successfuflly!", "Closed!"}, lines)
        End Using
    End Sub

    <Fact()>
    Public Sub ExitButtonClosesTheForm()
        Dim form As New Form1
        form.Show()
        ' Closing a form shown without a dialog disposes it, so IsDisposed shows the button closed
        ' the form.
        CType(form.Controls("Button2"), Button).PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

End Class
