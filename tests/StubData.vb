Imports System.IO

''' <summary>
''' Runs an action with the presence client's data copied to a folder of its own, changed by edit:
''' the client reloads its data for another folder. The original data is loaded again afterwards.
''' </summary>
Public Module StubData
    Public Sub WithChangedData(ByVal edit As Func(Of String, String), ByVal action As Action)
        Dim original As String = Environment.GetEnvironmentVariable("PRESENCEWEB_STUBS")
        Dim folder As String = Path.Combine(Path.GetTempPath(), "presenceweb-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "presence.xml"), edit(File.ReadAllText(Path.Combine(original, "presence.xml"))))
        Try
            Environment.SetEnvironmentVariable("PRESENCEWEB_STUBS", folder)
            action()
        Finally
            Environment.SetEnvironmentVariable("PRESENCEWEB_STUBS", original)
            Dim reloaded As New PSCMWebClientClass()
            Directory.Delete(folder, True)
        End Try
    End Sub
End Module
