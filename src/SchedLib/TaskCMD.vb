''' <summary>
''' Finds and kills the running copies of a program by its file name, with or without ".exe" and
''' in any case. A program run as "mono X.exe" counts as X.exe.
''' </summary>
Public Class TaskCMD

    Private Shared Function GetTasks(ByVal pName As String) As List(Of Process)
        Dim xName As String = pName.ToLower
        If Not xName.EndsWith(".exe") Then xName = xName & ".exe"
        Dim xList As New List(Of Process)
        For Each xProcess As Process In Process.GetProcesses()
            ' A process that ends while it is looked at is passed over.
            Try
                Dim xProgram As String = xProcess.ProcessName
                Dim xArgs() As String = IO.File.ReadAllText("/proc/" & xProcess.Id & "/cmdline").Split(ChrW(0))
                If IO.Path.GetFileName(xArgs(0)).StartsWith("mono") Then
                    For Each xArg As String In xArgs.Skip(1)
                        If Not xArg.StartsWith("-") Then xProgram = xArg : Exit For
                    Next
                End If
                xProgram = IO.Path.GetFileName(xProgram).ToLower
                If Not xProgram.EndsWith(".exe") Then xProgram = xProgram & ".exe"
                If xProgram = xName Then xList.Add(xProcess)
            Catch ex As Exception
            End Try
        Next
        Return xList
    End Function

    Public Shared Function SearchTask(ByVal pName As String) As Integer
        Return GetTasks(pName).Count
    End Function

    ''' <summary>
    ''' Kills each copy but the calling process, and returns how many it killed.
    ''' </summary>
    Public Shared Function KillTask(ByVal pName As String) As Integer
        Dim xKilled As Integer = 0
        For Each xProcess As Process In GetTasks(pName)
            If xProcess.Id <> Process.GetCurrentProcess.Id Then
                Try
                    xProcess.Kill()
                    xProcess.WaitForExit(5000)
                    xKilled = xKilled + 1
                Catch ex As Exception
                    Trace.WriteLine("KillTask: *" & pName & "* (" & xProcess.Id & ") can't be killed: " & ex.Message)
                End Try
            End If
        Next
        Return xKilled
    End Function

End Class
