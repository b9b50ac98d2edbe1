'*****************************************************************************************************
' Stand-in for GrapeCity ActiveReports' Windows viewer (Viewer.Win.Viewer), written from the callers
' (frmView.Viewer1, modH0302NS.fncPrint: Viewer1.Document = Report.Document). Not GrapeCity's code:
' a scrollable panel that draws each page of the document as a white sheet with its text lines.
'*****************************************************************************************************
Namespace GrapeCity.ActiveReports.Viewer.Win

    Public Class Viewer
        Inherits Panel

        Private Const cintMargin As Integer = 16
        Private mobjDocument As Global.GrapeCity.ActiveReports.Document.SectionDocument
        Private ReadOnly mfntPage As Font

        Public Sub New()
            Me.AutoScroll = True
            Me.DoubleBuffered = True
            Me.BackColor = Color.DimGray
            mfntPage = New Font("Noto Sans Mono CJK JP", 10)
            If mfntPage.Name <> "Noto Sans Mono CJK JP" Then mfntPage = New Font("ＭＳ ゴシック", 10)
        End Sub

        Public Property Document As Global.GrapeCity.ActiveReports.Document.SectionDocument
            Get
                Return mobjDocument
            End Get
            Set(ByVal value As Global.GrapeCity.ActiveReports.Document.SectionDocument)
                If mobjDocument IsNot Nothing Then RemoveHandler mobjDocument.PagesChanged, AddressOf subPagesChanged
                mobjDocument = value
                If mobjDocument IsNot Nothing Then AddHandler mobjDocument.PagesChanged, AddressOf subPagesChanged
                Call subPagesChanged(Me, EventArgs.Empty)
            End Set
        End Property

        '--- page size in pixels (A4 at 96 dpi)
        Private Function fncPageSize() As Size
            If mobjDocument IsNot Nothing AndAlso mobjDocument.Printer.Landscape Then Return New Size(1123, 794)
            Return New Size(794, 1123)
        End Function

        Private Sub subPagesChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim intCnt As Integer = If(mobjDocument Is Nothing, 0, mobjDocument.Pages.Count)
            Dim sz As Size = fncPageSize()
            Me.AutoScrollMinSize = New Size(sz.Width + cintMargin * 2, (sz.Height + cintMargin) * intCnt + cintMargin)
            Me.Invalidate()
        End Sub

        ''' <summary>
        ''' Unlike the ActiveReports viewer, which shows the rendered report pages, this stub draws
        ''' each page as a plain A4 white sheet with its text lines in one monospace font, inset 40
        ''' pixels.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If mobjDocument Is Nothing Then Return

            Dim sz As Size = fncPageSize()
            Dim intLineH As Integer = mfntPage.Height + 2
            e.Graphics.TranslateTransform(Me.AutoScrollPosition.X, Me.AutoScrollPosition.Y)

            For intP As Integer = 0 To mobjDocument.Pages.Count - 1
                Dim rct As New Rectangle(cintMargin, cintMargin + intP * (sz.Height + cintMargin), sz.Width, sz.Height)
                e.Graphics.FillRectangle(Brushes.White, rct)
                e.Graphics.DrawRectangle(Pens.Black, rct)
                Dim intY As Integer = rct.Top + 40
                For Each strLine As String In mobjDocument.Pages(intP).Lines
                    e.Graphics.DrawString(strLine, mfntPage, Brushes.Black, rct.Left + 40, intY)
                    intY += intLineH
                Next
            Next
        End Sub

    End Class

End Namespace
