Imports Microsoft.Win32
Imports Xunit

Public Class UtilRegistryTests

    <Fact>
    Public Sub AsociaQuitaUnComandoYDesasocia()
        ' A random suffix of eight hex digits keeps the test's extension from matching one that is
        ' already registered or was left by an earlier run.
        Dim ext = "fzt" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim progId = "FenreZoTest." & ext
        Dim errores As New List(Of String)
        ' Each raised error message is kept in the list, so the test can count which failures
        ' raise an error.
        Dim anotar As UtilRegistry.ErrorRegistryEventHandler = AddressOf errores.Add
        AddHandler UtilRegistry.ErrorRegistry, anotar
        Try
            Assert.True(UtilRegistry.AsociarExtension(ext, "/usr/bin/tool", progId))
            Assert.True(UtilRegistry.Existe(ext))
            Assert.Equal(progId, UtilRegistry.GetProgId("." & ext))
            Using clave = Registry.ClassesRoot.OpenSubKey(progId)
                ' The ProgID key's default value is the extension, then " Descripción de ", then
                ' the ProgID; the open command quotes both the executable and %1.
                Assert.Equal(ext & " Descripción de " & progId, clave.GetValue(""))
                Assert.Equal("""/usr/bin/tool"" ""%1""", clave.OpenSubKey("shell\open\command").GetValue(""))
            End Using

            Assert.True(UtilRegistry.AsociarExtension(ext, "/usr/bin/tool", progId, "print"))
            ' Removing a verb that was never added returns False but raises no error, as the empty
            ' list below shows, unlike removing print a second time.
            Assert.False(UtilRegistry.QuitarComandoExtension(ext, "Reopen"))
            Assert.True(UtilRegistry.QuitarComandoExtension(ext, "print"))
            Using clave = Registry.ClassesRoot.OpenSubKey(progId)
                Assert.Null(clave.OpenSubKey("shell\print"))
                Assert.NotNull(clave.OpenSubKey("shell\open\command"))
            End Using
            Assert.Empty(errores)
            ' A verb that is not there: the failure is raised and the call returns False.
            Assert.False(UtilRegistry.QuitarComandoExtension(ext, "print"))
            Assert.Single(errores)

            ' Disassociating removes both the extension key and the ProgID key.
            Assert.True(UtilRegistry.DesasociarExtension(ext))
            Assert.False(UtilRegistry.Existe(ext))
            Assert.Null(Registry.ClassesRoot.OpenSubKey(progId))
        Finally
            RemoveHandler UtilRegistry.ErrorRegistry, anotar
            ' Cleanup ignores keys that are already gone, so it works whether the test finished or
            ' stopped early.
            Registry.ClassesRoot.DeleteSubKeyTree("." & ext, False)
            Registry.ClassesRoot.DeleteSubKeyTree(progId, False)
        End Try
    End Sub

    <Fact>
    Public Sub SinExtensionEjecutableOProgIdDevuelveFalso()
        ' An empty extension, executable or ProgID each make the association fail, and no key is
        ' left for fztx.
        Assert.False(UtilRegistry.AsociarExtension("", "tool", "FenreZoTest.x"))
        Assert.False(UtilRegistry.AsociarExtension("fztx", "", "FenreZoTest.x"))
        Assert.False(UtilRegistry.AsociarExtension("fztx", "tool", ""))
        Assert.False(UtilRegistry.Existe("fztx"))
    End Sub

End Class
