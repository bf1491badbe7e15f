' Creates, removes and checks Windows file-extension associations under HKEY_CLASSES_ROOT. The
' extension key's default value names a progId key, and that key's shell\<command>\command default
' value holds the command line that runs the executable. GetProgId reads the link from extension
' to progId, and the removal and existence checks rely on it. Failures raise the shared
' ErrorRegistry event instead of throwing, and the caller gets False or an empty string. A dot is
' put in front only when ext has no dot anywhere, so "w3msi" and ".w3msi" name the same key.
Imports System.Resources
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Web.Services.Protocols
Imports Microsoft.Office.Interop

Public Class UtilRegistry

    ''' <summary>
    ''' Shared, so one handler receives the exception messages from every method of the class.
    ''' </summary>
    Public Shared Event ErrorRegistry(ByVal Message As String)
    ''' <summary>
    ''' Crear la extension ext, apuntando al progId
    ''' </summary>
    ''' <param name="ext">Extensión a crear, Ejemplo "w3msi"</param>
    ''' <param name="exe">Ejecutable que abrirá la extension</param>
    ''' <param name="progId">Nombre del progID a crear</param>
    ''' <param name="comando">Acción del comando a registrar</param>
    ''' <param name="descripcion">Descripcion de la extension</param>
    Public Shared Function AsociarExtension(ByVal ext As String, ByVal exe As String, ByVal progId As String, ByVal comando As String, ByVal descripcion As String) As Boolean
        ' Only ext, exe and progId are required, and an empty one makes the method return False
        ' without touching the registry.
        If (String.IsNullOrEmpty(ext)) OrElse (String.IsNullOrEmpty(exe)) OrElse _
         (String.IsNullOrEmpty(progId)) Then
            Return False
        End If
        If (String.IsNullOrEmpty(comando)) Then
            comando = "open"
        End If
        If (String.IsNullOrEmpty(descripcion)) Then
            ' Runs before the dot is added, so ext "w3msi" and progId "App.Doc" give "w3msi
            ' Descripción de App.Doc".
            descripcion = ext + " Descripción de " + progId
        End If
        If ext.IndexOf(".") = -1 Then
            ext = "." + ext
        End If
        Dim regKey As RegistryKey = Nothing
        Dim shellKey As RegistryKey = Nothing
        Try
            Dim valorProg As String = GetProgId(ext)
            regKey = Registry.ClassesRoot.CreateSubKey(ext)
            regKey.SetValue("", progId)
            ' The variable is reused for the progId key, so the Finally block can close only that
            ' second key.
            regKey.Close()
            regKey = Registry.ClassesRoot.CreateSubKey(progId)
            regKey.SetValue("", descripcion)

            valorProg = "shell\" + comando + "\command"
            shellKey = regKey.CreateSubKey(valorProg)
            If (Not shellKey Is Nothing) Then
                ' With exe C:\a b.exe the value is "C:\a b.exe" "%1". The quotes keep paths with
                ' spaces intact, and Windows puts the opened file's path in place of %1.
                shellKey.SetValue("", """" + exe + """ ""%1""")
                shellKey.Close()
            End If
        Catch ex As Exception
            RaiseEvent ErrorRegistry(ex.Message)
            Return False
        Finally
            If (Not regKey Is Nothing) Then
                regKey.Close()
            End If
        End Try

        Return True
    End Function
    Public Shared Function AsociarExtension(ByVal ext As String, ByVal exe As String, ByVal progId As String) As Boolean
        Return AsociarExtension(ext, exe, progId, "open", "")
    End Function
    Public Shared Function AsociarExtension(ByVal ext As String, ByVal exe As String, ByVal progId As String, ByVal comando As String) As Boolean
        Return AsociarExtension(ext, exe, progId, comando, "")
    End Function
    Public Shared Function QuitarComandoExtension(ByVal ext As String, ByVal comando As String) As Boolean
        If String.IsNullOrEmpty(comando) Then Return False
        ' The check ignores case and looks for "open" anywhere in the name, so "OpenWith" is
        ' refused as well as "open".
        If comando.ToLower.Contains("open") Then Return False
        If ext.IndexOf(".") = -1 Then
            ext = "." + ext
        End If
        Dim valorProg As String = GetProgId(ext)
        Try
            If (Not String.IsNullOrEmpty(valorProg)) AndAlso valorProg.Length > 0 Then
                ' Opened writable because DeleteSubKeyTree needs write access.
                Using regKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(valorProg, True)
                    If Not regKey Is Nothing Then
                        valorProg = "shell\" + comando
                        regKey.DeleteSubKeyTree(valorProg)
                        Return True
                    End If

                End Using
            End If
        Catch ex As Exception
            RaiseEvent ErrorRegistry(ex.Message)
        End Try

        Return False
    End Function

    Public Shared Function DesasociarExtension(ByVal ext As String) As Boolean
        If ext.IndexOf(".") = -1 Then
            ext = "." + ext
        End If

        Dim valorProg As String = GetProgId(ext)
        Try
            If (Not String.IsNullOrEmpty(valorProg)) AndAlso valorProg.Length > 0 Then
                ' The extension key is deleted first. If deleting the progId key then throws, the
                ' extension key is already gone and the method still returns False.
                Registry.ClassesRoot.DeleteSubKeyTree(ext)
                Registry.ClassesRoot.DeleteSubKeyTree(valorProg)
                Return True
            End If
        Catch ex As Exception
            RaiseEvent ErrorRegistry(ex.Message)
        End Try

        Return False
    End Function
    Public Shared Function Existe(ByVal ext As String) As Boolean
        If ext.IndexOf(".") = -1 Then
            ext = "." + ext
        End If
        Dim valorProg As String = GetProgId(ext)
        ' True only when the extension key exists and has a non-empty default value.
        If String.IsNullOrEmpty(valorProg) Then Return False
        Return valorProg.Length > 0
    End Function
    Public Shared Function GetProgId(ByVal ext As String) As String
        Dim valorProg As String = ""
        Try
            Using regKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(ext)
                If Not regKey Is Nothing Then
                    ' When the key has no default value, GetValue returns Nothing and ToString
                    ' throws. The Catch then raises ErrorRegistry and returns "".
                    valorProg = regKey.GetValue("").ToString()
                    regKey.Close()
                End If
            End Using
        Catch ex As Exception
            RaiseEvent ErrorRegistry(ex.Message)
            Return ""
        End Try
        Return valorProg
    End Function
End Class
