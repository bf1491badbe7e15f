''' <summary>
''' A form class that declares no members; the tests find each new chart on the last of its
''' FatTabCnt tab pages.
''' </summary>
Public Class FrmChartFx

End Class
