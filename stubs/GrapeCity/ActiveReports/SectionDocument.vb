'*****************************************************************************************************
' Stand-in for GrapeCity ActiveReports (SectionDocument, Printer), written from the callers
' (modH0302NS.fncPrint: Report.Document.Printer.Landscape, Viewer1.Document). Not GrapeCity's code:
' a document is a list of pages, a page a list of text lines.
'*****************************************************************************************************
Namespace GrapeCity.ActiveReports.Document

    Public Class SectionDocument

        Public ReadOnly Property Printer As New Global.GrapeCity.ActiveReports.Printing.Printer
        Public ReadOnly Property Pages As New List(Of Page)

        '--- raised when SectionReport.Run has laid out the pages (the viewer redraws)
        Public Event PagesChanged As EventHandler

        Friend Sub subRaisePagesChanged()
            RaiseEvent PagesChanged(Me, EventArgs.Empty)
        End Sub

    End Class

    Public Class Page
        Public ReadOnly Property Lines As New List(Of String)
    End Class

End Namespace

Namespace GrapeCity.ActiveReports.Printing

    Public Class Printer
        Public Property Landscape As Boolean = False
    End Class

End Namespace
