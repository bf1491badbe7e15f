Namespace My

    ' The following events are available for MyApplication:
    ' Startup: Raised when the application starts, before the startup form is created.
    ' Shutdown: Raised after all application forms are closed.  This event is not raised if the application terminates abnormally.
    ' UnhandledException: Raised if the application encounters an unhandled exception.
    ' StartupNextInstance: Raised when launching a single-instance application and the application is already active. 
    ' NetworkAvailabilityChanged: Raised when the network connection is connected or disconnected.
    Partial Friend Class MyApplication

        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
            If My.Computer.FileSystem.DirectoryExists(Export.Path) Then
                ' DeleteAllContents also removes any exported files still in the folder.
                My.Computer.FileSystem.DeleteDirectory(Export.Path, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
        End Sub

        ''' <summary>
        ''' Startup runs before the main form is created, so Export.Path is set before any form can
        ''' use it.
        ''' </summary>
        Private Sub MyApplication_Startup(ByVal sender As System.Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' The trailing backslash lets callers append a file name directly.
            Export.Path = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\PELRAVEL\Temp\"
            If Not My.Computer.FileSystem.DirectoryExists(Export.Path) Then
                My.Computer.FileSystem.CreateDirectory(Export.Path)
            End If
        End Sub

    End Class

End Namespace
