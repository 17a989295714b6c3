''' <summary>
''' Visual Basic's MsgBox, one call at a time. Under Mono two boxes built at once on two threads
''' crash the process inside MessageBox.Show (libgdiplus), so each call here waits until the box
''' before it is answered, then hands on to Interaction.MsgBox. The code of SchedLib and the files
''' that import SchedLib call this MsgBox by the same name.
''' </summary>
Public Module MsgBoxOneAtATime

    Private m_Lock As New Object

    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Function MsgBox(ByVal pPrompt As Object, Optional ByVal pButtons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal pTitle As Object = Nothing) As MsgBoxResult
        ' A box without a title is named after the program that calls it, as Interaction.MsgBox
        ' names it.
        If pTitle Is Nothing Then pTitle = Reflection.Assembly.GetCallingAssembly.GetName.Name
        SyncLock m_Lock
            Return Interaction.MsgBox(pPrompt, pButtons, pTitle)
        End SyncLock
    End Function

End Module
