''' <summary>
''' Runs a fixed demonstration against a Nox hardware key when the demo button is clicked, logging
''' each step to lstboxMsg. The handler finds keys, reads the first key's UID, and opens that key
''' with a key ID string. It then writes and reads back memory and storage, and closes the key. Each
''' library call returns zero on success. On a nonzero result the handler logs the code from
''' NoxGetLastError and exits, calling NoxClose first only for failures that occur after NoxOpen has
''' succeeded.
''' </summary>
Public Class FormMain
    ''' <summary>
    ''' One library instance serves every call in the handler, so NoxGetLastError is asked on this
    ''' same object right after a call fails.
    ''' </summary>
    Private noxApi As New Nox2DotNet2Lib.Nox2AppApis
    Private Sub btnDemo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDemo.Click
        Dim nRetCode As Integer = 0
        ' NoxFind fills handle; every later call addresses only handle(0), the first key found.
        Dim handle(8) As Integer
        Dim nfindCount(1) As Integer

        '查找所有Nox Key
        nRetCode = noxApi.NoxFind(-1, handle, nfindCount)
        ' nfindCount(0) receives the number of keys found, and a nonzero return ends the demo
        ' before any key is used.
        If Not nRetCode = 0 Then
            lstboxMsg.Items.Add("Not Found Nox Keys!")
            Exit Sub
        Else
            lstboxMsg.Items.Add(String.Format("Find {0} Nox Keys!", nfindCount(0)))
        End If

        '读Nox Key的70bit UID.
        Dim uidString() As SByte = New SByte(32) {}
        Dim tempStr As String
        Dim i As Long = 0

        '70bit UID 的返回值. UID 全球唯一, 包含了客户信息.
        nRetCode = noxApi.NoxGetUID(handle(0), uidString)
        If Not nRetCode = 0 Then
            '错误代码, 查帮助文档.
            lstboxMsg.Items.Add(String.Format("GetUID fail, error code = {0}", noxApi.NoxGetLastError()))
            Exit Sub
        End If
        tempStr = ""
        ' The UID text is built from the first 32 of uidString's 33 elements, with Chr turning
        ' each byte value into one character, for example 65 into A.
        For i = 0 To 31
            tempStr = tempStr + Chr(uidString(i))
        Next i
        lstboxMsg.Items.Add(String.Format("GUID:" & tempStr))

        '产生128bit的KeyId. 用于加密从Nox Key读出的数据.
        Dim caKeyId As String = "YOUR_128BIT_KEY_ID_HEX"
        '打开key.
        nRetCode = noxApi.NoxOpen(handle(0), caKeyId)
        ' The memory and storage calls below depend on this open handle, so every failure after
        ' this point closes it before exiting.
        If Not nRetCode = 0 Then
            lstboxMsg.Items.Add(String.Format("NoxOpen fail, error code = {0}", noxApi.NoxGetLastError()))
            Exit Sub
        End If
        lstboxMsg.Items.Add(String.Format("Open Key Successfuflly!"))

        '定义用于保存待写入数据的数组
        Dim MemWriteTmp As Byte()
        '定义用于保存从key读出数据的数组
        Dim MemReadTmp As Byte()
        Dim StoreWriteTmp As Byte()
        Dim StoreReadTmp As Byte()

        '记忆空间大小为8 bytes
        '首先来定义写入的数据
        MemWriteTmp = New Byte(8) {}

        MemWriteTmp(0) = 1
        MemWriteTmp(1) = 2
        MemWriteTmp(2) = 3
        MemWriteTmp(3) = 4
        MemWriteTmp(4) = 5
        MemWriteTmp(5) = 6
        MemWriteTmp(6) = 7
        MemWriteTmp(7) = 8

        '写数据 Offset = 0, size = 8 Bytes
        nRetCode = noxApi.NoxWriteMem(handle(0), MemWriteTmp)
        If (0 <> nRetCode) Then
            lstboxMsg.Items.Add(String.Format("Write Memory fail, error code = {0}", noxApi.NoxGetLastError()))
            noxApi.NoxClose(handle(0))
            Exit Sub
        End If
        lstboxMsg.Items.Add(String.Format("Write Memory Successfuflly!"))

        '定义用于保存从key读出数据的数组
        MemReadTmp = New Byte(8) {}

        '读回写入的数据
        nRetCode = noxApi.NoxReadMem(handle(0), MemReadTmp)
        ' Success here rests on the return code alone, because MemReadTmp is never compared with
        ' MemWriteTmp.
        If Not nRetCode = 0 Then
            lstboxMsg.Items.Add(String.Format("Read Memory fail, error code = {0}", noxApi.NoxGetLastError()))
            noxApi.NoxClose(handle(0))
            Exit Sub
        End If
        lstboxMsg.Items.Add(String.Format("Read Memory Successfuflly!"))

        ' Each byte k is set to k, giving 0 to 63, and index 64 stays zero. The offset 0 passed
        ' below starts the write at the beginning of storage.
        StoreWriteTmp = New Byte(64) {}

        For k As Long = 0 To 63
            StoreWriteTmp(k) = CByte(k)
        Next k
        '写数据 Offset = 0, size = 64 Bytes
        nRetCode = noxApi.NoxWriteStorage(handle(0), 0, StoreWriteTmp)
        If Not nRetCode = 0 Then
            lstboxMsg.Items.Add(String.Format("Write storage fail, error code = {0}", noxApi.NoxGetLastError()))
            noxApi.NoxClose(handle(0))
            Exit Sub
        End If
        lstboxMsg.Items.Add(String.Format("Write storage Successfuflly!"))

        '定义用于保存从key读出数据的数组
        StoreReadTmp = New Byte(64) {}

        '读回写入的数据 Offset = 0, size = 64 Bytes
        nRetCode = noxApi.NoxReadStorage(handle(0), 0, StoreReadTmp)
        If Not nRetCode = 0 Then
            lstboxMsg.Items.Add(String.Format("Read storage fail, error code = {0}", noxApi.NoxGetLastError()))
            noxApi.NoxClose(handle(0))
            Exit Sub
        End If
        lstboxMsg.Items.Add(String.Format("Read storage Successfuflly!"))

        '关闭Key.
        noxApi.NoxClose(handle(0))
        ' The return value of NoxClose is not checked, so "Closed!" is logged whatever the close
        ' call reports.
        lstboxMsg.Items.Add(String.Format("Closed!"))
    End Sub
End Class
