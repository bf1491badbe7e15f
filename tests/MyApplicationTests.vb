Imports System.Collections.ObjectModel
Imports System.Reflection
Imports Microsoft.VisualBasic.ApplicationServices
Imports Xunit

Public Class MyApplicationTests

    <Fact>
    Public Sub ElArranqueCreaLaCarpetaTemporalYElCierreLaBorra()
        Dim aplicacion As New FenreZo.My.MyApplication
        ' Reflection reaches the protected OnStartup and OnShutdown methods of
        ' WindowsFormsApplicationBase, so the test runs them without starting the application.
        Dim llamar = Function(nombre As String, argumentos As Object()) GetType(WindowsFormsApplicationBase) _
            .GetMethod(nombre, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(aplicacion, argumentos)

        llamar("OnStartup", {New StartupEventArgs(New ReadOnlyCollection(Of String)({}))})
        ' Startup must set Export.Path to a folder ending in PELRAVEL\Temp and create that folder,
        ' and shutdown must delete it.
        Assert.EndsWith("\PELRAVEL\Temp\", Export.Path)
        Assert.True(My.Computer.FileSystem.DirectoryExists(Export.Path))

        llamar("OnShutdown", {})
        Assert.False(My.Computer.FileSystem.DirectoryExists(Export.Path))
    End Sub

End Class
