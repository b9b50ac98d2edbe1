'*****************************************************************************************************
' Stand-in for GrapeCity ActiveReports (SectionReport), written from the callers
' (modH0302NS.fncPrint and the reports rptSITZ / rptISIMARU / rptMonitor). Not GrapeCity's code;
' no renderer: Run lays the declared fields of each DataSource row out as text lines on pages.
'
' How a report declares its layout (in its constructor):
'   mstrTitle            title on the first line of every page
'   mstrGroupKeys        columns whose change starts a new group (header block again)
'   mblnNewPagePerGroup  True: each group starts on a new page
'   mintLinesPerPage     lines per page (title included)
'   subAddHeader(col, caption, format, blnNewLine)   header field "caption:value" (per group;
'                        an empty caption puts the value right after the previous one)
'   subAddDetail(col, caption, width, format)        detail column (one line per row)
'   fncText(dr, col, format)  Overridable: the text of one field (for computed columns)
' A field with a format is right aligned (numbers), without one left aligned.
'*****************************************************************************************************
Namespace GrapeCity.ActiveReports

    Public Class SectionReport

        '--- one declared field
        Protected Class ReportField
            Public mstrColumn As String
            Public mstrCaption As String
            Public mintWidth As Integer
            Public mstrFormat As String
            Public mblnNewLine As Boolean
        End Class

        Public Property DataSource As Object

        Private ReadOnly mobjDocument As New Global.GrapeCity.ActiveReports.Document.SectionDocument

        Public ReadOnly Property Document As Global.GrapeCity.ActiveReports.Document.SectionDocument
            Get
                Return mobjDocument
            End Get
        End Property

        Protected mstrTitle As String = ""
        Protected mstrGroupKeys() As String = New String() {}
        Protected mblnNewPagePerGroup As Boolean = False
        Protected mintLinesPerPage As Integer = 40

        Protected mlstHeader As New List(Of ReportField)
        Protected mlstDetail As New List(Of ReportField)

        Protected Sub subAddHeader(ByVal strColumn As String, ByVal strCaption As String, _
                                   Optional ByVal strFormat As String = "", _
                                   Optional ByVal blnNewLine As Boolean = False)
            mlstHeader.Add(New ReportField With {.mstrColumn = strColumn, .mstrCaption = strCaption, _
                                                 .mstrFormat = strFormat, .mblnNewLine = blnNewLine})
        End Sub

        Protected Sub subAddDetail(ByVal strColumn As String, ByVal strCaption As String, _
                                   ByVal intWidth As Integer, Optional ByVal strFormat As String = "")
            mlstDetail.Add(New ReportField With {.mstrColumn = strColumn, .mstrCaption = strCaption, _
                                                 .mintWidth = intWidth, .mstrFormat = strFormat})
        End Sub

        '--- the text of one field; reports override it for computed columns
        Protected Overridable Function fncText(ByVal dr As DataRow, ByVal strColumn As String, _
                                               ByVal strFormat As String) As String
            Dim objValue As Object = dr(strColumn)
            If objValue Is DBNull.Value Then Return ""
            If strFormat <> "" AndAlso IsNumeric(objValue) Then Return CDec(objValue).ToString(strFormat)
            Return Convert.ToString(objValue).Trim
        End Function

        '*** lays the rows of DataSource (a DataTable) out on Document.Pages
        Public Sub Run()

            Dim dtb As DataTable = TryCast(DataSource, DataTable)
            Dim objPage As Global.GrapeCity.ActiveReports.Document.Page = Nothing
            Dim strPrevKey As String = Nothing

            mobjDocument.Pages.Clear()

            If dtb IsNot Nothing Then
                For Each dr As DataRow In dtb.Rows
                    Dim strKey As String = String.Join(vbTab, mstrGroupKeys.Select(Function(s) Convert.ToString(dr(s))))
                    Dim blnNewGroup As Boolean = (strKey <> strPrevKey)
                    Dim lstHead As List(Of String) = fncHeaderLines(dr)

                    If objPage Is Nothing OrElse _
                       (blnNewGroup AndAlso mblnNewPagePerGroup) OrElse _
                       (blnNewGroup AndAlso objPage.Lines.Count + lstHead.Count + 3 > mintLinesPerPage) OrElse _
                       objPage.Lines.Count >= mintLinesPerPage Then
                        objPage = fncNewPage(lstHead)
                    ElseIf blnNewGroup Then
                        objPage.Lines.Add("")
                        objPage.Lines.AddRange(lstHead)
                        objPage.Lines.Add(fncCaptionLine())
                    End If

                    objPage.Lines.Add(fncDetailLine(dr))
                    strPrevKey = strKey
                Next
            End If

            If objPage Is Nothing Then Call fncNewPage(New List(Of String))

            Call mobjDocument.subRaisePagesChanged()

        End Sub

        Private Function fncNewPage(ByVal lstHead As List(Of String)) As Global.GrapeCity.ActiveReports.Document.Page
            Dim objPage As New Global.GrapeCity.ActiveReports.Document.Page
            mobjDocument.Pages.Add(objPage)
            objPage.Lines.Add(mstrTitle & "    " & mobjDocument.Pages.Count.ToString & " 頁")
            objPage.Lines.AddRange(lstHead)
            objPage.Lines.Add(fncCaptionLine())
            Return objPage
        End Function

        Private Function fncHeaderLines(ByVal dr As DataRow) As List(Of String)
            Dim lst As New List(Of String)
            Dim strLine As String = ""
            For Each fld As ReportField In mlstHeader
                If fld.mblnNewLine AndAlso strLine <> "" Then
                    lst.Add(strLine)
                    strLine = ""
                End If
                If fld.mstrCaption = "" Then
                    strLine &= " " & fncText(dr, fld.mstrColumn, fld.mstrFormat)      ' 見出しなしは前の項目に続ける
                Else
                    If strLine <> "" Then strLine &= "   "
                    strLine &= fld.mstrCaption & ":" & fncText(dr, fld.mstrColumn, fld.mstrFormat)
                End If
            Next
            If strLine <> "" Then lst.Add(strLine)
            Return lst
        End Function

        Private Function fncCaptionLine() As String
            Return String.Join(" ", mlstDetail.Select(Function(f) fncPad(f.mstrCaption, f.mintWidth, f.mstrFormat <> "")))
        End Function

        Private Function fncDetailLine(ByVal dr As DataRow) As String
            Return String.Join(" ", mlstDetail.Select(Function(f) fncPad(fncText(dr, f.mstrColumn, f.mstrFormat), f.mintWidth, f.mstrFormat <> "")))
        End Function

        '--- pads (or cuts) to intWidth columns; full-width characters count 2
        Private Shared Function fncPad(ByVal strText As String, ByVal intWidth As Integer, ByVal blnRight As Boolean) As String
            Dim intLen As Integer = 0
            Dim strOut As String = ""
            For Each c As Char In strText
                Dim intW As Integer = If(AscW(c) > &HFF AndAlso Not (AscW(c) >= &HFF61 AndAlso AscW(c) <= &HFF9F), 2, 1)
                If intLen + intW > intWidth Then Exit For
                strOut &= c
                intLen += intW
            Next
            If blnRight Then Return New String(" "c, intWidth - intLen) & strOut
            Return strOut & New String(" "c, intWidth - intLen)
        End Function

    End Class

End Namespace
