' Clicks Demo on a shown FormMain with a key set in NOX2_KEYS.
Public Class FormMainTests

    <Fact()>
    Public Sub DemoRunsEveryStepWithTheUid()
        ' Set before FormMain is created; the text before the equals sign is the uid the GUID line
        ' must echo.
        Environment.SetEnvironmentVariable("NOX2_KEYS", "0123456789ABCDEF=YOUR_128BIT_KEY_ID_HEX")
        Using form As New FormMain
            ' Shown first, since PerformClick does nothing on a button that cannot be selected, as
            ' on a hidden form.
            form.Show()
            CType(form.Controls("btnDemo"), Button).PerformClick()
            Dim lines() As Object = CType(form.Controls("lstboxMsg"), ListBox).Items.Cast(Of Object).ToArray()
            ' Eight lines in this exact order; the uid is followed by 16 NUL characters.
            Assert.Equal(New Object() {"Find 1 Nox Keys!", "GUID:0123456789ABCDEF" & New String(ChrW(0), 16),
                "Open Key Successfuflly!", "Write Memory Successfuflly!", "Read Memory Successfuflly!",
                "Write storage Successfuflly!", "Read storage Successfuflly!", "Closed!"}, lines)
        End Using
    End Sub

End Class
