' The rules that the jobs rest on, where no job's test takes that path.
Public Class RuleTests
    <Fact>
    Public Sub ReadIniFindsTheKeyInItsOwnSection()
        Dim file As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, "[Setting]" & vbCrLf & "Key Type=3" & vbCrLf & "Key=secret" & vbCrLf &
                                   "[CAN1]" & vbCrLf & "Tcp Port=4001" & vbCrLf & "Remote IP= 127. 0. 1. 100" & vbCrLf &
                                   "[CAN2]" & vbCrLf & "Tcp Port=4002" & vbCrLf)
        Assert.Equal("4002", ReadINI(file, "CAN2", "Tcp Port"))
        ' Case differs in both the section and the key, and the lookup must skip the earlier "Key
        ' Type" line.
        Assert.Equal("secret", ReadINI(file, "setting", "KEY"))
        ' The value keeps its leading space.
        Assert.Equal(" 127. 0. 1. 100", ReadINI(file, "CAN1", "Remote IP"))
        ' "Tcp Port" appears only under the CAN sections, so it is not found in Setting and the
        ' result is empty.
        Assert.Equal("", ReadINI(file, "Setting", "Tcp Port"))
        Assert.Equal("", ReadINI(file, "CAN3", "Tcp Port"))
        IO.File.Delete(file)
        ' The file is gone by now, so this asserts that a missing file also reads as empty.
        Assert.Equal("", ReadINI(file, "CAN1", "Tcp Port"))
    End Sub
End Class
