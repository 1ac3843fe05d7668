' Drives a hardware key through the NOX2APPILib object that is created when the form loads.
' Button1 finds keys, reads the UID of the first key found, and opens that key with a password. It
' then writes to and reads back the key's memory and storage, logging each step to lstboxMsg. A
' library call counts as successful only when it returns 0; on any other result the error from
' NoxGetLastError is logged and the handler stops. Button2 closes the form.
Imports NOX2APPILib

Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Shared by both handlers; Button1 depends on Form1_Load having already created it.
    ''' </summary>
    Dim NoxApi As Nox2AppClass
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        NoxApi = New Nox2AppClass
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim NoxId As Integer
        Dim NoxCount As Integer
        Dim res As Integer
        Dim i As Long
        Dim NoxIds(8) As Integer


        NoxId = &HFFFFFFFF
        ' NoxCount is only logged; every later call uses just the key held in NoxIds(0).
        res = NoxApi.NoxFind(NoxId, NoxIds(0), NoxCount)
        If res <> 0 Then
            lstboxMsg.Items.Add("Not Found Nox Keys!")
            Exit Sub
        End If

        lstboxMsg.Items.Add(String.Format("Find {0} Nox Keys!", NoxCount))

        Dim uid_mbuf(32) As Byte
        res = NoxApi.NoxGetUID(NoxIds(0), uid_mbuf(0))
        If res <> 0 Then
            lstboxMsg.Items.Add(String.Format("GetUID fail, error code = {0}", NoxApi.NoxGetLastError))
            Exit Sub
        End If


        Dim uidstr As String
        uidstr = ""
        ' Each of the 32 UID bytes becomes one character through Chr, so a byte of 65 adds "A" to
        ' the string.
        For i = 0 To 31
            uidstr = uidstr + Chr(uid_mbuf(i))
        Next i
        lstboxMsg.Items.Add(String.Format("GUID:" + uidstr))
        Dim passwd As String
        passwd = "YOUR_NOX_PASSWORD"
        res = NoxApi.NoxOpen(NoxIds(0), passwd)
        If res <> 0 Then
            lstboxMsg.Items.Add(String.Format("NoxOpen fail, error code = {0}", NoxApi.NoxGetLastError))
            Exit Sub
        End If
        lstboxMsg.Items.Add(String.Format("Open Key Successfuflly!"))

        Dim dmwbuf(8) As Byte
        Dim dmrbuf(8) As Byte
        dmwbuf(0) = 1
        dmwbuf(1) = 2
        dmwbuf(2) = 3
        dmwbuf(3) = 4
        dmwbuf(4) = 5
        dmwbuf(5) = 6
        dmwbuf(6) = 7
        dmwbuf(7) = 8
        ' From here on the key is open, so every failure path calls NoxClose before Exit Sub,
        ' while the earlier failures simply exit.
        res = NoxApi.NoxWriteMem(NoxIds(0), dmwbuf(0))
        If 0 <> res Then
            lstboxMsg.Items.Add(String.Format("Write Memory fail, error code = {0}", NoxApi.NoxGetLastError))
            NoxApi.NoxClose(NoxIds(0))
            Exit Sub
        End If
        lstboxMsg.Items.Add(String.Format("Write Memory Successfuflly!"))

        res = NoxApi.NoxReadMem(NoxIds(0), dmrbuf(0))
        If 0 <> res Then
            lstboxMsg.Items.Add(String.Format("Read Memory fail, error code = {0}", NoxApi.NoxGetLastError))
            NoxApi.NoxClose(NoxIds(0))
            Exit Sub
        End If

        lstboxMsg.Items.Add(String.Format("Read Memory Successfuflly!"))

        Dim DataWbuf(64) As Byte


        ' Fills indexes 0 to 63 with their own index, so DataWbuf(5) = 5, and passes 0 as the
        ' second argument of the write.
        For i = 0 To 63
            DataWbuf(i) = CByte(i)
        Next
        res = NoxApi.NoxWriteStorage(NoxIds(0), 0, DataWbuf(0))

        If 0 <> res Then
            lstboxMsg.Items.Add(String.Format("Write storage fail, error code = {0}", NoxApi.NoxGetLastError))
            NoxApi.NoxClose(NoxIds(0))
            Exit Sub
        End If
        lstboxMsg.Items.Add(String.Format("Write storage Successfuflly!"))

        Dim DataRbuf(64) As Byte
        res = NoxApi.NoxReadStorage(NoxIds(0), 0, DataRbuf(0))

        If 0 <> res Then
            lstboxMsg.Items.Add(String.Format("Read storage fail, error code = {0}", NoxApi.NoxGetLastError))
            NoxApi.NoxClose(NoxIds(0))
            Exit Sub
        End If
        lstboxMsg.Items.Add(String.Format("Read storage Successfuflly!"))

        ' Reached only when every step succeeded, so the key is closed once before the final log
        ' line.
        NoxApi.NoxClose(NoxIds(0))
        lstboxMsg.Items.Add(String.Format("Closed!"))
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
