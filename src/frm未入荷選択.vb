Imports GrapeCity.Win.MultiRow
Imports Oracle.DataAccess.Client

'*****************************************************************************************************
'NAME           : frm未入荷選択.vb
'FUNCTION       : 未入荷の発注明細の選択 (frmH0301NS の F9)
'                 店舗 mintTenpo・仕入先 mintSiire の発注明細 (HACYM, 区分 1) で 発注数 > 入荷済数 の行を一覧し、
'                 選んだ行を明細 mMrs の末尾に追加して DialogResult.Yes で閉じる。
'                 追加した行は gudtMeisai / gudtIniValue / gudtHACY_Key / gudtHACY_M / gobjHACY.mudtM の
'                 同じ添字 (グリッド行 + 1) に入れる。呼出側は mblnAction未入荷 を立てて
'                 fncMake仕入Data の gudtHACY_Key/M 作成を飛ばすので、ここで全行分をそろえる。
'*****************************************************************************************************
Public Class frm未入荷選択
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set before ShowDialog, because Load reads it. It filters the HACYM query and, unless
    ''' gintSyohnTenpoLock is 1, also the product-name join.
    ''' </summary>
    Public mintTenpo As Integer                     '店舗
    Public mintSiire As Integer                     '仕入先
    ''' <summary>
    ''' Target grid. Its RowCount is also the highest array index in use, because grid row n sits at
    ''' index n in the global arrays.
    ''' </summary>
    Public mMrs As GcMultiRow                       '追加先の明細

    ''' <summary>
    ''' Holds the query result, which Load then trims to order lines not yet in the grid and extends
    ''' with a leading 選択 column.
    ''' </summary>
    Private mdtbHACY As New DataTable               '未入荷の発注明細

    Friend WithEvents dgvHACY As New DataGridView
    Friend WithEvents btnAll As New Button
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub New()
        With dgvHACY
            .Location = New Point(8, 8)
            .Size = New Size(864, 400)
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End With
        With btnAll
            .Text = "全選択"
            .Location = New Point(8, 418)
        End With
        With btnOK
            .Text = "ＯＫ"
            .Location = New Point(690, 418)
        End With
        With btnCancel
            .Text = "取消"
            .Location = New Point(790, 418)
            .DialogResult = DialogResult.Cancel
        End With

        With Me
            .Text = "未入荷選択"
            .FormBorderStyle = FormBorderStyle.FixedDialog
            .MaximizeBox = False
            .MinimizeBox = False
            .ShowInTaskbar = False
            .StartPosition = FormStartPosition.CenterParent
            .ClientSize = New Size(880, 452)
            .Controls.AddRange(New Control() {dgvHACY, btnAll, btnOK, btnCancel})
            .CancelButton = btnCancel
        End With
    End Sub

    '*****************************************************************************************************
    'NAME           : Load
    'FUNCTION       : 未入荷の発注明細を読み、既に明細にある行を除いて一覧にする
    '*****************************************************************************************************
    Private Sub frm未入荷選択_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim strSQL As String

        ' ZAN is KOSU minus SIKOSU, so 10 ordered with 4 received shows 6. The LEFT JOIN keeps
        ' lines with no SYOHN row and gives them the name ' '.
        strSQL = "SELECT H.S_DATE, H.DENP, H.GYO, H.JAN, NVL(S.NM, ' ') AS SYOHN_NM, H.BUMON," _
               & " H.KOSU - H.SIKOSU AS ZAN, H.DKIN, H.UKIN, H.NDATE, H.MEMO1," _
               & " H.TENPO, H.SIIRE, H.TANTO, H.MAKER, H.HAHOU, H.ITAK, H.TAXKUBN, H.DKINS, H.UKINS," _
               & " H.KOSU, H.SIKOSU, H.SIDATE, H.SIDENP, H.SIENDDATE" _
               & " FROM HACYM H LEFT JOIN SYOHN S" _
               & "   ON S.KAISYA = H.KAISYA AND S.TENPO = :STENPO AND S.CD = H.JAN" _
               & " WHERE H.KAISYA = :KAISYA AND H.TENPO = :TENPO AND H.SIIRE = :SIIRE AND H.KUBN = 1" _
               & "   AND H.DELDATE = 0 AND H.KOSU > H.SIKOSU" _
               & " ORDER BY H.S_DATE, H.DENP, H.GYO"
        Try
            Using cmd As New OracleCommand(strSQL, gobjCommDB.mcnnMate)
                ' Parameters are added in the order their placeholders appear in the SQL. When
                ' gintSyohnTenpoLock is 1, product names come from store 0's SYOHN rows.
                cmd.Parameters.Add(":STENPO", IIf(gintSyohnTenpoLock = 1, 0, mintTenpo))
                cmd.Parameters.Add(":KAISYA", gintIni会社)
                cmd.Parameters.Add(":TENPO", mintTenpo)
                cmd.Parameters.Add(":SIIRE", mintSiire)
                Using dap As New OracleDataAdapter(cmd)
                    dap.Fill(mdtbHACY)
                End Using
            End Using
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "frm未入荷選択" & vbCrLf & ex.Message, Nothing)
            MessageBox.Show("発注データの取得に失敗しました。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        '--- 列名は大文字に、既に明細にある発注行は除く
        For Each col As DataColumn In mdtbHACY.Columns
            ' Upper-cases every column name so lookups such as dr("S_DATE") here, and the ones
            ' made through clsHACY.ClsHACY.fncData_M, find their column.
            col.ColumnName = col.ColumnName.ToUpper
        Next
        ' Runs backwards so RemoveAt does not shift rows that have not been checked yet.
        For intR As Integer = mdtbHACY.Rows.Count - 1 To 0 Step -1
            If fncInMeisai(mdtbHACY.Rows(intR)) Then mdtbHACY.Rows.RemoveAt(intR)
        Next
        ' SetOrdinal(0) shifts every query column one place right. Grid indexes 0 to 11 are then
        ' 選択 plus S_DATE through MEMO1.
        mdtbHACY.Columns.Add("選択", GetType(Boolean)).SetOrdinal(0)
        For Each dr As DataRow In mdtbHACY.Rows
            dr("選択") = False
        Next
        ' Marks the False defaults as the rows' original state.
        mdtbHACY.AcceptChanges()

        dgvHACY.DataSource = mdtbHACY
        For Each col As DataGridViewColumn In dgvHACY.Columns
            col.ReadOnly = (col.Name <> "選択")
            ' TENPO and every later column stay hidden but remain in the rows, because
            ' subAddMeisai reads them.
            col.Visible = (col.Index <= 11)
        Next
        With dgvHACY.Columns
            .Item("S_DATE").HeaderText = "発注日"
            .Item("DENP").HeaderText = "伝票番号"
            .Item("GYO").HeaderText = "行"
            .Item("JAN").HeaderText = "商品コード"
            .Item("SYOHN_NM").HeaderText = "商品名"
            .Item("BUMON").HeaderText = "部門"
            .Item("ZAN").HeaderText = "未入荷数"
            .Item("DKIN").HeaderText = "原単価"
            .Item("UKIN").HeaderText = "売単価"
            .Item("NDATE").HeaderText = "納期"
            .Item("MEMO1").HeaderText = "備考"
            .Item("SYOHN_NM").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With
    End Sub

    ''' <summary>
    ''' Shown fires after Load has filled the table. Setting DialogResult here closes the dialog as
    ''' soon as it appears.
    ''' </summary>
    Private Sub frm未入荷選択_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If mdtbHACY.Rows.Count = 0 Then
            MessageBox.Show("未入荷の発注はありません。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub

    '--- 既に明細にある発注行か (発注日・伝票番号・行)
    Private Function fncInMeisai(ByVal dr As DataRow) As Boolean
        ' Before any key arrays exist, no order line counts as already present.
        If gudtHACY_Key Is Nothing OrElse gudtHACY_M Is Nothing Then Return False
        ' Checks indexes 1 to RowCount, the ones backing grid rows, and stops early if either
        ' array is shorter than the grid.
        For intX As Integer = 1 To mMrs.RowCount
            If intX > UBound(gudtHACY_Key) OrElse intX > UBound(gudtHACY_M) Then Exit For
            ' Matches on order date, slip number and line number. For example, an order line with
            ' DENP 15 and GYO 3 already stored at index 2 is dropped from the list.
            If gudtHACY_Key(intX).intS_DATE = CInt(dr("S_DATE")) _
                AndAlso gudtHACY_Key(intX).intDENP = CInt(dr("DENP")) _
                AndAlso gudtHACY_M(intX).intGYO = CInt(dr("GYO")) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub btnAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAll.Click
        ' Commits a pending checkbox edit first so it cannot overwrite the True values afterwards.
        dgvHACY.EndEdit()
        For Each dr As DataRow In mdtbHACY.Rows
            dr("選択") = True
        Next
    End Sub

    '*****************************************************************************************************
    'NAME           : btnOK_Click
    'FUNCTION       : 選んだ発注行を明細の末尾に追加
    '*****************************************************************************************************
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim lstDR As New List(Of DataRow)
        Dim intMax As Integer

        dgvHACY.EndEdit()
        ' A clicked checkbox may still be in edit. EndEdit commits the cell and EndCurrentEdit
        ' pushes the row into the DataRow, so the last click is counted.
        Me.BindingContext(mdtbHACY).EndCurrentEdit()
        For Each dr As DataRow In mdtbHACY.Rows
            If CBool(dr("選択")) Then lstDR.Add(dr)
        Next
        If lstDR.Count = 0 Then
            MessageBox.Show("追加する行を選択してください。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' Checked before anything changes. For example, a limit of 20 with 17 rows and 4 selected
        ' gives 21, which is rejected.
        If gintMAX仕入伝票行 < mMrs.RowCount + lstDR.Count Then
            MessageBox.Show("明細は " & gintMAX仕入伝票行 & " 行までです。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        '--- 配列を (行数 + 5) まで広げる
        intMax = mMrs.RowCount + lstDR.Count + 5
        ' Arrays only grow here. ReDim Preserve keeps existing elements and creates the array when
        ' it is Nothing.
        If gudtMeisai Is Nothing OrElse UBound(gudtMeisai) < intMax Then ReDim Preserve gudtMeisai(intMax)
        If gudtIniValue Is Nothing OrElse UBound(gudtIniValue) < intMax Then ReDim Preserve gudtIniValue(intMax)
        If gudtHACY_Key Is Nothing OrElse UBound(gudtHACY_Key) < intMax Then ReDim Preserve gudtHACY_Key(intMax)
        If gudtHACY_M Is Nothing OrElse UBound(gudtHACY_M) < intMax Then ReDim Preserve gudtHACY_M(intMax)
        If gobjHACY.mudtM Is Nothing OrElse UBound(gobjHACY.mudtM) < intMax Then ReDim Preserve gobjHACY.mudtM(intMax)

        ' Each call appends one row and raises mMrs.RowCount, so the grid shows the rows in table
        ' order.
        For Each dr As DataRow In lstDR
            Call subAddMeisai(dr)
        Next

        Me.DialogResult = DialogResult.Yes
    End Sub

    '*****************************************************************************************************
    'NAME           : subAddMeisai
    'FUNCTION       : 発注行 1 行を明細の末尾 (添字 intX = 行数 + 1) に追加
    '                 明細の値は subSetMeisaiFromHACY (frmH0301NS) と同じ作り方
    '*****************************************************************************************************
    Private Sub subAddMeisai(ByVal dr As DataRow)
        ' One past the current row count. Because the method ends by setting RowCount to intX,
        ' consecutive calls get consecutive indexes.
        Dim intX As Integer = mMrs.RowCount + 1
        Dim udtKey As New clsHACY.ClsHACY.Data_Key
        ' fncData_M reads HACYM columns from the row through the lambda, which relies on the
        ' upper-cased names set in Load.
        Dim udtM As clsHACY.ClsHACY.Data_M = clsHACY.ClsHACY.fncData_M(Function(strCol) dr(strCol))

        With udtKey
            .intKAISYA = gintIni会社
            .intS_DATE = dr("S_DATE")
            .intTENPO = dr("TENPO")
            ' 1 matches the KUBN = 1 filter in the Load query.
            .intKUBN = 1
            .intSIIRE = dr("SIIRE")
            .intDENP = dr("DENP")
        End With
        ' The same record goes into all three arrays at intX, keeping them aligned with the grid
        ' row.
        gudtHACY_Key(intX) = udtKey
        gudtHACY_M(intX) = udtM
        gobjHACY.mudtM(intX) = udtM

        ' A fresh record, so nothing left at this index from an earlier row carries over.
        gudtMeisai(intX) = New ClsSITZ.ClsSITZ.Data_M
        With gudtMeisai(intX)
            .intMKUBN = 0
            ' The line number equals the array index and grid row.
            .intGYO = intX
            .intBGYO = 0
            .lngTANTO = udtM.lngTANTO
            .intMAKER = udtM.intMAKER
            .intBUMON = udtM.intBUMON
            .lngJAN = udtM.lngJAN
            .intTOKUBAI = 0
            .intHAHOU = udtM.intHAHOU
            .intITAK = udtM.intITAK
            .intTAXKUBN = udtM.intTAXKUBN
            .intZKOSIN = 0
            .intchkDelete = 0
            .decDKIN = udtM.decDKIN
            .decDKINS = udtM.decDKINS
            .decUKIN = udtM.decUKIN
            .decUKINS = udtM.decUKINS
            ' Only the unreceived remainder is taken. KOSU 10 and SIKOSU 4 give 6, the same as
            ' ZAN.
            .decKOSU = udtM.decKOSU - udtM.decSIKOSU
            ' Category 1 is 内税 according to fncGetTaxName. For it, the N unit prices are the
            ' tax-included ones; for every other category they are the plain ones.
            If .intTAXKUBN = 1 Then         '内税は税込単価
                .decDKINN = udtM.decDKINS
                .decUKINN = udtM.decUKINS
            Else
                .decDKINN = udtM.decDKIN
                .decUKINN = udtM.decUKIN
            End If
            ' Each amount is unit price times quantity, rounded to 0 decimals. For example, 123.45
            ' × 6 = 740.70, which mode 0 makes 740 and modes 1 and 2 make 741.
            .decDKEIN = fncRound(.decDKINN * .decKOSU, 0, gintRound原価)
            .decUKEIN = fncRound(.decUKINN * .decKOSU, 0, gintRound売価)
            .decDKEI = fncRound(.decDKIN * .decKOSU, 0, gintRound原価)
            .decDKEIS = fncRound(.decDKINS * .decKOSU, 0, gintRound原価)
            .decUKEI = fncRound(.decUKIN * .decKOSU, 0, gintRound売価)
            .decUKEIS = fncRound(.decUKINS * .decKOSU, 0, gintRound売価)
            .intNDATE = udtM.intNDATE
            ' Links the row back to its order line, using the same three values fncInMeisai
            ' compares.
            .intHSDate = udtKey.intS_DATE
            .intHDenp = udtKey.intDENP
            .intHGyo = udtM.intGYO
        End With

        ' Stores this row's starting prices and display names alongside the row.
        With gudtIniValue(intX)
            .decDKIN = gudtMeisai(intX).decDKIN
            .decDKINS = gudtMeisai(intX).decDKINS
            .decDKINN = gudtMeisai(intX).decDKINN
            .decUKIN = gudtMeisai(intX).decUKIN
            .decUKINS = gudtMeisai(intX).decUKINS
            .decUKINN = gudtMeisai(intX).decUKINN
            ' TrimEnd removes trailing blanks, so the query's ' ' for a missing product becomes an
            ' empty name.
            .strJAN_NM = dr("SYOHN_NM").ToString.TrimEnd
            ' An unknown department code yields "未登録".
            .strBUMON_NM = fncGetNM_MyTable(gdtbBUMON, udtM.intBUMON)
        End With

        '--- 最終行として表示 (fnc表示MrsGrid は intReadMax < 0 で最終行だけを埋める)
        mMrs.RowCount = intX
        Call fnc表示MrsGrid(udtKey, -1, mMrs)
    End Sub

End Class
