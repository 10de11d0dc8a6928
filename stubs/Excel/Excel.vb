' Stand-in for Microsoft Excel's interop library (Microsoft.Office.Interop.Excel): Excel is not on
' this machine. Cells keep what the code writes; SaveAs writes every sheet as plain text.
Namespace Microsoft.Office.Interop.Excel
    Public Class Application
    End Class
    Public Class Workbook
    End Class
End Namespace
