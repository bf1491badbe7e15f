' Stand-in for the FarsiLibrary.Win tab strip: WinForms' TabControl does the work.
Namespace FarsiLibrary.Win

    Public Class FATabStrip
        Inherits TabControl

        Public Sub AddTab(ByVal item As FATabStripItem, ByVal autoSelect As Boolean)
            TabPages.Add(item)
            If autoSelect Then SelectedTab = item
        End Sub
    End Class

    Public Class FATabStripItem
        Inherits TabPage

        Public Sub New(ByVal caption As String, ByVal image As Image)
            MyBase.New(caption)
        End Sub
    End Class

End Namespace
