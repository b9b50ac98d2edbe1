' Lays out the form's function-key panel and detail grid, loads the screen-definition XML, and
' handles the header fields of a purchase slip. subXml_画面定義_Read deserializes the XML into
' mXml画面定義, splits each comma-separated field definition into gudt項目Data0302, then applies
' visibility, captions and tab order to the matching labels and inputs. subInit_FuncPanel and
' cboKUBUN_SelectedIndexChanged read captions from mXml画面定義, so the XML must be loaded before
' either runs. The event handlers then drive entry: changing 区分 restyles the combo and grid
' headers, Enter on the slip number checks the header and moves to the grid, and the Validated
' handlers fill in names and warn about dates.
Option Explicit On

Imports GrapeCity.Win.MultiRow
Imports System.Xml.Serialization
Imports MyClassLibrary
Imports MyCommonClass

Partial Public Class frmH0302NS
    Inherits System.Windows.Forms.Form

    ''' *********************************************************************************
    '''<Summary>
    '''初期設定フォームコントロール
    '''</Summary>
    '''<param name="blnFkeyUse">[IN]ファンクションキー</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    ''' *********************************************************************************
    Private Sub subInit_FuncPanel(ByRef blnFkeyUse() As Boolean) 'ADD 2015/03/02
        Dim i As Integer
        ' The F1 caption defaults to 終了 and becomes 戻る only when gstrPGMID is H0301MT.
        Dim strF1キー名 As String = "終了"

        '-----------------------------------------------------
        'fkeypanel関連は画面内に表がない場合は必ず必要
        'コントロール設定
        'FkeyPanel初期化
        '-----------------------------------------------------
        If gstrPGMID = "H0301MT" Then strF1キー名 = "戻る"
        ' Slots 1 to 12 describe the basic function-key row. From slot 13 the captions restart at
        ' F1, so slot n shows F(n-12): 13 is F1, 15 is F3, 17 is F5 and 19 is F7. mcntFP_Init is
        ' called before any slot is written.
        With CntFP
            '動的に横に配列を増やしています
            .mcntFP_Init()
            'メニューは同じで３つです（基本メニュー、印刷メニュー、メモ）
            .mcntFPintF_FUNC(0) = True
            ' Of the basic row, only F1 is switched on here. Every other basic key is set False
            ' and stays off until other code turns it on through mblnFkeyUse.
            .mcntFPintF_FUNC(1) = True

            .mcntFPstrL_NAME(1) = "F1"
            .mcntFPstrB_NAME(1) = strF1キー名

            .mcntFPcolBColor(1) = Color.LightCoral '#FF8080
            .mcntFPcolFColor(1) = Color.Black

            '下部ファンクションキーのFalse時グレイ
            .mcntFPintF_FUNC(3) = False
            .mcntFPstrL_NAME(3) = "F3"
            .mcntFPstrB_NAME(3) = "中止"

            .mcntFPcolBColor(3) = Color.LightPink '#FFC0C0
            .mcntFPcolFColor(3) = Color.Red

            '下部ファンクションキーのFalse時グレイ
            .mcntFPintF_FUNC(4) = False
            .mcntFPstrL_NAME(4) = "F4 "
            .mcntFPstrB_NAME(4) = "モニター"

            .mcntFPcolBColor(4) = gcolB印字
            .mcntFPcolFColor(4) = gcolF印字

            .mcntFPintF_FUNC(5) = False
            .mcntFPstrL_NAME(5) = "F5"
            .mcntFPstrB_NAME(5) = "ＥＯＳ"

            .mcntFPcolBColor(5) = gcolBフリー
            .mcntFPcolFColor(5) = gcolFフリー

            .mcntFPintF_FUNC(6) = False
            .mcntFPstrL_NAME(6) = "F6"
            .mcntFPstrB_NAME(6) = "新規"

            .mcntFPcolBColor(6) = gcolB新規
            .mcntFPcolFColor(6) = gcolF新規

            .mcntFPintF_FUNC(7) = False
            .mcntFPstrL_NAME(7) = "F7"
            .mcntFPstrB_NAME(7) = "変更"

            .mcntFPcolBColor(7) = gcolB変更
            .mcntFPcolFColor(7) = gcolF変更

            .mcntFPintF_FUNC(8) = False
            .mcntFPstrL_NAME(8) = "F8"
            .mcntFPstrB_NAME(8) = "削除"

            .mcntFPcolBColor(8) = gcolB削除
            .mcntFPcolFColor(8) = gcolF削除

            .mcntFPintF_FUNC(9) = False
            .mcntFPstrL_NAME(9) = "F9"
            .mcntFPstrB_NAME(9) = "伝票印刷"

            .mcntFPcolBColor(9) = gcolB印字
            .mcntFPcolFColor(9) = gcolF印字

            .mcntFPintF_FUNC(10) = False
            ' The F10 caption is built from XmlSYOHN. If mXml画面定義 has not been loaded yet, reading
            ' it throws.
            .mcntFPstrL_NAME(10) = "F10"
            'UPD 2015/04/22 START -------------------------------------------------
            .mcntFPstrB_NAME(10) = mXml画面定義.XmlSYOHN & "登録"
            'UPD 2015/04/22 END   -------------------------------------------------

            .mcntFPcolBColor(10) = Color.LightPink '#FFC0C0
            .mcntFPcolFColor(10) = Color.Black

            .mcntFPintF_FUNC(11) = False
            .mcntFPstrL_NAME(11) = "F11"
            .mcntFPstrB_NAME(11) = "検索"

            .mcntFPcolBColor(11) = Color.LightGray '#C0C0C0
            .mcntFPcolFColor(11) = Color.Black

            .mcntFPintF_FUNC(12) = False
            .mcntFPstrL_NAME(12) = "F12"
            .mcntFPstrB_NAME(12) = "実行"

            .mcntFPcolBColor(12) = Color.WhiteSmoke
            .mcntFPcolFColor(12) = Color.DarkGreen

            '印刷メニュー用
            'UPD 2015/04/24 START -------------------------------------------------
            .mcntFPintF_FUNC(13) = True
            ' Appending an empty string turns a missing XmlTANTO value into an empty caption
            ' instead of Nothing.
            .mcntFPstrL_NAME(13) = "F1 "
            .mcntFPstrB_NAME(13) = mXml画面定義.XmlTANTO & ""
            .mcntFPcolBColor(13) = Color.LightGray '#C0C0C0
            .mcntFPcolFColor(13) = Color.Black
            'UPD 2015/04/24 END   -------------------------------------------------

            .mcntFPintF_FUNC(15) = True
            .mcntFPstrL_NAME(15) = "F3 "
            .mcntFPstrB_NAME(15) = "印刷ｸﾘｱ"
            .mcntFPcolBColor(15) = Color.LightPink '#FFC0C0
            .mcntFPcolFColor(15) = Color.Red

            .mcntFPintF_FUNC(17) = True
            .mcntFPstrL_NAME(17) = "F5 "
            .mcntFPstrB_NAME(17) = "設定"
            .mcntFPcolBColor(17) = Color.LightGray '#C0C0C0
            .mcntFPcolFColor(17) = Color.Black

            .mcntFPintF_FUNC(19) = True 'Add 2021/03/16 倉庫入出荷
            .mcntFPstrL_NAME(19) = "F7 " 'Add 2021/03/16 倉庫入出荷
            .mcntFPstrB_NAME(19) = "仕入履歴" 'Add 2021/03/16 倉庫入出荷
            .mcntFPcolBColor(19) = gcolB変更 'Add 2021/03/16 倉庫入出荷
            .mcntFPcolFColor(19) = gcolF変更 'Add 2021/03/16 倉庫入出荷


            ' Copies the enabled flags for slots 1 to C_MAX_Fkey into the caller's array, so the
            ' array needs an upper bound of at least C_MAX_Fkey. Slot 0 is not copied. Slots this
            ' routine never sets, such as 2, 14, 16 and 18, pass on whatever state they already
            ' have.
            For i = 1 To C_MAX_Fkey
                blnFkeyUse(i) = .mcntFPintF_FUNC(i)
            Next
        End With
    End Sub

    ''' <summary>
    ''' シート及び初期色設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub subSet_MrsPropaty()

        ' Both gradient colours are the same, so alternating rows get a flat light-cyan fill.
        ' Enter moves to the next cell, and typing starts editing. Users cannot add rows, so rows
        ' appear only from code, for example when txtDenp_KeyDown sets RowCount to 1.
        With mrsMeisai
            .AlternatingRowsDefaultCellStyle.GradientColors = New Color() {Color.FromArgb(192, 255, 255), Color.FromArgb(192, 255, 255)}
            .AlternatingRowsDefaultCellStyle.GradientDirection = GrapeCity.Win.MultiRow.GradientDirection.Center
            .AlternatingRowsDefaultCellStyle.GradientStyle = GrapeCity.Win.MultiRow.GradientStyle.Vertical
            .ShortcutKeyManager.Register(GrapeCity.Win.MultiRow.SelectionActions.MoveToNextCell, Keys.Return)
            .EditMode = GrapeCity.Win.MultiRow.EditMode.EditOnKeystrokeOrShortcutKey 'Add 2017/06/03
            .AllowUserToAddRows = False
        End With

    End Sub
    ''' *********************************************************************************
    '''<Summary>
    '''       運用設定XmlをxmlDataへ読込む処理
    '''</Summary>
    '''<remarks></remarks>
    '''<history>
    ''' </history>
    ''' *********************************************************************************
    Private Sub subXml_画面定義_Read()
        ' The path is the application folder joined directly to the file name, so gstrAPL_PATH
        ' must already end with a separator. The file is read in the system's default ANSI code
        ' page rather than UTF-8.
        Dim strPATH As String = gstrAPL_PATH + C_FILE_MyXML
        Dim serializer As New XmlSerializer(GetType(XmlData))
        Dim sr As System.IO.StreamReader = Nothing
        ' The order matters. Conversion reads mXml画面定義, and sub画面項目セット処理 reads the gudt項目Data0302
        ' entries that the conversion fills. Any exception in these steps, including a bad field
        ' in a definition string, reaches the Catch below.
        Try
            sr = New System.IO.StreamReader(strPATH, System.Text.Encoding.Default)
            ' XML をデシリアライズ逆シリアル化する 
            mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
            'ファイルを閉じる
            sr.Close()
            'xmlデータを 項目Data へ変換
            subXml_to_項目Data()
            '画面定義セット処理
            sub画面項目セット処理()
        Catch oExcept As Exception
            'ファイルを閉じる
            If sr IsNot Nothing Then sr.Close()

            ' Any failure while opening, reading, converting or applying the settings lands here.
            ' End then stops the whole application at once, without the normal form closing events.
            Dim strMSG As String = "運用設定情報の取得エラー" & vbCrLf & "プログラムを終了します"
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End
        End Try
    End Sub
    ''' *********************************************************************************
    '''<Summary>
    '''          xmlDataを 項目Data0302 へ順次変換  Add 2011/10/04
    '''</Summary>
    '''<remarks></remarks>
    '''<history>
    ''' </history>
    ''' *********************************************************************************
    Private Sub subXml_to_項目Data()
        ' Entries 0 and 1 hold only a name, taken straight from the title and printer settings.
        ' Every other entry is one comma-separated definition string, split here and unpacked by
        ' sub各項目定義変換処理 into the slot given by its KeyCtrl value.
        Dim strWK() As String

        '共通処理用
        gudt項目Data0302(0).strName = mXml画面定義.XmlTitle
        gudt項目Data0302(1).strName = mXml画面定義.XmlMyPrinter

        '画面項目Data(2)＝区分 取得
        strWK = Split(mXml画面定義.Xml区分, ",")
        ' An empty setting splits into a one-element array. The converter then fails at
        ' strData(1), and the caller reports a settings error and ends the program.
        sub各項目定義変換処理(strWK, KeyCtrl.区分)
        '画面項目Data(3)＝委託仕入 取得 
        strWK = Split(mXml画面定義.Xml委託仕入, ",")
        sub各項目定義変換処理(strWK, KeyCtrl.委託仕入)
        '画面項目Data(4)＝特売仕入 取得 
        strWK = Split(mXml画面定義.Xml特売仕入, ",")
        sub各項目定義変換処理(strWK, KeyCtrl.特売仕入)
        '画面項目Data(5)＝伝票印刷 取得 
        strWK = Split(mXml画面定義.Xml伝票印刷, ",")
        sub各項目定義変換処理(strWK, KeyCtrl.伝票印刷)
        '画面項目Data(6)＝店舗 取得
        strWK = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strWK, KeyCtrl.店舗)
        '画面項目Data(7)＝仕入先 取得
        strWK = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strWK, KeyCtrl.仕入先)
        '画面項目Data(8)＝担当者 取得 
        strWK = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strWK, KeyCtrl.担当者)
        '画面項目Data(9)＝備考 取得 
        strWK = Split(mXml画面定義.Xml備考, ",")
        sub各項目定義変換処理(strWK, KeyCtrl.備考)
        '画面項目Data(10)＝帳合先 取得 
        strWK = Split(mXml画面定義.Xml帳合先, ",")
        sub各項目定義変換処理(strWK, KeyCtrl.帳合先)
        '画面項目Data(11)＝処理日付 取得 
        strWK = Split(mXml画面定義.Xml処理日付, ",")
        sub各項目定義変換処理(strWK, KeyCtrl.処理日付)
        '画面項目Data(12)＝伝票日付 取得
        strWK = Split(mXml画面定義.Xml伝票日付, ",")
        sub各項目定義変換処理(strWK, KeyCtrl.伝票日付)
        '画面項目Data(13)＝伝票番号 取得 
        strWK = Split(mXml画面定義.Xml伝票番号, ",")
        sub各項目定義変換処理(strWK, KeyCtrl.伝票番号) 'Add 2011/10/04

    End Sub
    ''' *********************************************************************************
    '''<Summary>
    '''   各項目定義変換処理  Add 2011/10/04
    '''</Summary>
    '''<param name="strData"></param>
    '''<remarks></remarks>
    '''<history>
    ''' </history>
    ''' *********************************************************************************
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Needs at least nine fields, and fields 1 to 5 must convert with CInt. For example,
        ' "伝票番号,1,0,12,1,0,,,  " gives name 伝票番号, level 1, init 0, tab index 12, tab stop 1, focus
        ' 0 and empty memo fields. Fewer fields, or a non-numeric number, throws, and the
        ' exception ends up in subXml_画面定義_Read. Fields after the ninth are ignored.
        With gudt項目Data0302(intI)
            ' The name keeps its spaces here. They are trimmed only when subSet画面項目属性 copies it to
            ' the caption label.
            .strName = strData(0)
            .intLevel = CInt(strData(1))
            .intInit = CInt(strData(2))
            .intIndex = CInt(strData(3))
            .intTabStop = CInt(strData(4))
            .intFocus = CInt(strData(5))
            .strNewSet = strData(6).Trim
            .strMemo1 = strData(7).Trim
            ' Unlike fields 6 and 7, memo 2 is trimmed only at the end, so leading spaces survive.
            .strMemo2 = strData(8).TrimEnd

        End With
    End Sub
    ''' *************************************************************************************
    '''     機能: 
    ''' 					
    ''' <returns> </returns>
    '''     <para>	    空</para>
    '''     <para>	 </para>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    ''' *************************************************************************************
    Private Sub sub画面項目セット処理()
        ' Each call pairs a definition slot with its caption label, its input control and an
        ' optional name label. The check boxes have no separate caption, so Nothing is passed for
        ' the label.
        With Me
            subSet画面項目属性(KeyCtrl.区分, .lbl区分, .cboKUBUN)
            subSet画面項目属性(KeyCtrl.委託仕入, Nothing, .chkItaku)
            subSet画面項目属性(KeyCtrl.特売仕入, Nothing, .chkTOKUBAI)
            subSet画面項目属性(KeyCtrl.伝票印刷, Nothing, .chkPrint)
            subSet画面項目属性(KeyCtrl.店舗, .lblTenpoCD, .txtTenpo, .lblTenpoNM)
            subSet画面項目属性(KeyCtrl.仕入先, .lblSiireCD, .txtSiire, .lblSiireNM)
            subSet画面項目属性(KeyCtrl.担当者, .lblTantoCD, .txtTanto, .lblTantoNM)
            subSet画面項目属性(KeyCtrl.備考, .lblBiko, .txtBiko)
            subSet画面項目属性(KeyCtrl.帳合先, .lblTyouaiCD, .txtTyouai, .lblTyouaiNM)
            subSet画面項目属性(KeyCtrl.処理日付, .lblSDate, .txtSDate)
            subSet画面項目属性(KeyCtrl.伝票日付, .lblDDate, .txtDDate)
            subSet画面項目属性(KeyCtrl.伝票番号, .lblDenp, .txtDenp)

            ' This test is not the level > 0 test that subSet画面項目属性 uses. The combo shows for any
            ' nonzero level of 帳合先.
            .cboTyouai.Visible = gudt項目Data0302(KeyCtrl.帳合先).intLevel <> 0

        End With

    End Sub

    ''' *************************************************************************************
    '''     機能: 運用設定により、    = NnsTxt.Visible True・False 
    ''' 					
    ''' <returns>True:  =  False:  </returns>
    '''     <para>	    項目名       = lbl項目名.Text </para>
    '''     <para>	 </para>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>
    ''' *************************************************************************************
    Private Sub subSet画面項目属性(ByVal intI As Integer,
                            ByVal lbl項目名 As Label,
                            ByVal NnsTxt As Control,
                            Optional ByVal lblコメント As Label = Nothing)
        'ラベル、テキストの表示制御はFalseで
        If Not lbl項目名 Is Nothing Then
            ' Everything is hidden first. A level of 0 or below therefore leaves the item hidden,
            ' and running this again after a settings change cannot leave a stale item visible.
            lbl項目名.Visible = False
        End If
        NnsTxt.Visible = False

        If Not lblコメント Is Nothing Then
            lblコメント.Visible = False
        End If

        ' Levels 1 and 2 are handled the same way here. This routine only sets visibility,
        ' caption, tab index and tab stop; it does not enable or disable the input. CBool makes
        ' any nonzero intTabStop a tab stop.
        With gudt項目Data0302(intI)
            'レベルはテキスト　1:必須入力　2:入力不可　0:非表示
            If .intLevel > 0 Then
                'ラベル、テキストの表示制御はTrueで
                If Not lbl項目名 Is Nothing Then
                    lbl項目名.Visible = True
                End If
                NnsTxt.Visible = True
                '項目名の取得（後ろのスペースはカットする）
                '必須入力のデータについて
                If Not lbl項目名 Is Nothing Then
                    lbl項目名.Text = Trim(.strName)
                End If
                'タブオーダー順の設定
                NnsTxt.TabIndex = .intIndex
                'タブストップの設定
                NnsTxt.TabStop = CBool(.intTabStop)
                '値引時仕入先総額表示
                If Not lblコメント Is Nothing Then
                    '       SOUGAKUコメント  .intLevel >0 OFFの時はVisible False
                    lblコメント.Visible = True
                End If
                ' lblSOUGAKU is not part of the reset at the top. It is only ever made visible
                ' here, and only when the 仕入先 item has a level above 0.
                Select Case intI
                    Case KeyCtrl.仕入先
                        lblSOUGAKU.Visible = True
                End Select

            End If
        End With

    End Sub

    ''' *********************************************************************************
    '''<Summary>
    '''      区分より、伝票仮表示（返品の場合は当日の日付をセット
    '''</Summary>
    '''<remarks></remarks>
    ''' *********************************************************************************
    Private Sub cboKUBUN_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboKUBUN.SelectedIndexChanged
        '区　分   ：   1   2   3   4   5
        '１．卸益内仕入
        '２．卸益内値引
        '３．卸益外仕入
        '４．卸益外値引
        '５．返品
        '６．移動

        If Me.cboKUBUN.SelectedIndex = 1 _
            Or Me.cboKUBUN.SelectedIndex = 2 _
            Or Me.cboKUBUN.SelectedIndex = 3 _
            Or Me.cboKUBUN.SelectedIndex = 5 Then

            ' The combo turns red for indices 1, 2, 3 and 5. Every other index, including -1 when
            ' nothing is selected, goes to the Else branch.
            Me.cboKUBUN.ForeColor = Color.White
            Me.cboKUBUN.BackColor = Color.Red

            ' SelectedIndex is zero-based. In new mode with gint返品DDATE = 1, indices 1 and 5 get
            ' the placeholder slip date 2099/12/31. With gint返品DDATE = 1, slip printing (F9) is
            ' switched off in every mode.
            If gint返品DDATE = 1 And
               genmMode = 処理Mode.新規 And
                (Me.cboKUBUN.SelectedIndex = 1 Or Me.cboKUBUN.SelectedIndex = 5) Then    'Add 2011/12/20
                Me.txtDDate.Text = "2099/12/31"        'Add    2010/07/26
            End If                            'Add 2011/12/20
            If gint返品DDATE = 1 Then
                ' This branch never turns F印刷 back on. Once the red indices disable it, only a
                ' later choice that reaches the Else branch restores it.
                mblnFkeyUse(F印刷) = False
                Call subFkey_Function()
            End If

        Else
            ' Choosing any non-red index clears txtDDate in every mode, including change mode. F印刷
            ' is re-enabled and subFkey_Function is called only if the key was off, which avoids
            ' needless refreshes.
            Me.cboKUBUN.ForeColor = Color.Black
            Me.cboKUBUN.BackColor = Color.White
            Me.txtDDate.Text = ""
            If Me.mblnFkeyUse(F印刷) = False Then
                Me.mblnFkeyUse(F印刷) = True
                Call subFkey_Function()
            End If


        End If

        ' While pnlKey is disabled, the grid headers keep whatever captions the last enabled
        ' change set.
        If Me.pnlKey.Enabled = False Then
            Exit Sub
        End If

        Dim objTemplate As Template_F0302
        ' The template is edited here and assigned back to mrsMeisai at the end, so the new header
        ' captions and Selectable settings reach the grid together.
        objTemplate = CType(mrsMeisai.Template, Template_F0302)

        ' Index 2 relabels the cost columns as discount columns, highlighted in yellow, and makes
        ' the selling-price cell unselectable. Index 3 does the opposite. Every other index
        ' restores plain captions and makes both price cells selectable.
        If Me.cboKUBUN.SelectedIndex = 2 Then
            objTemplate.ColumnHeader_DKIN.Value = "原単価 値引額"
            objTemplate.ColumnHeader_DKEI.Value = "原価 値引額"
            objTemplate.ColumnHeader_UKIN.Value = "売単価"
            objTemplate.ColumnHeader_UKEI.Value = "売価金額"
            objTemplate.ColumnHeader_DKIN.Style.ForeColor = Color.Yellow
            objTemplate.ColumnHeader_DKEI.Style.ForeColor = Color.Yellow
            objTemplate.ColumnHeader_UKIN.Style.ForeColor = Color.White
            objTemplate.ColumnHeader_UKEI.Style.ForeColor = Color.White
            '値引きの場合の原単価函数値引モード時真
            objTemplate.DKIN.Selectable = True
            objTemplate.UKIN.Selectable = False
            lblDKEI.Text = "原価 値引計"
            lblUKEI.Text = "売価計"

        ElseIf Me.cboKUBUN.SelectedIndex = 3 Then
            objTemplate.ColumnHeader_DKIN.Value = "原単価"
            objTemplate.ColumnHeader_DKEI.Value = "原価金額"
            objTemplate.ColumnHeader_UKIN.Value = "売単価 値引額"
            objTemplate.ColumnHeader_UKEI.Value = "売価 値引額"
            objTemplate.ColumnHeader_DKIN.Style.ForeColor = Color.White
            objTemplate.ColumnHeader_DKEI.Style.ForeColor = Color.White
            objTemplate.ColumnHeader_UKIN.Style.ForeColor = Color.Yellow
            objTemplate.ColumnHeader_UKEI.Style.ForeColor = Color.Yellow
            '頭引きの場合の売単価は函数値引モード時真
            objTemplate.DKIN.Selectable = False
            objTemplate.UKIN.Selectable = True
            lblDKEI.Text = "原価計"
            lblUKEI.Text = "売価 値引計"
        Else
            objTemplate.ColumnHeader_DKIN.Value = "原単価"
            objTemplate.ColumnHeader_DKEI.Value = "原価金額"
            objTemplate.ColumnHeader_UKIN.Value = "売単価"
            objTemplate.ColumnHeader_UKEI.Value = "売価金額"
            objTemplate.ColumnHeader_DKIN.Style.ForeColor = Color.White
            objTemplate.ColumnHeader_DKEI.Style.ForeColor = Color.White
            objTemplate.ColumnHeader_UKIN.Style.ForeColor = Color.White
            objTemplate.ColumnHeader_UKEI.Style.ForeColor = Color.White
            objTemplate.DKIN.Selectable = True
            objTemplate.UKIN.Selectable = True
            lblDKEI.Text = "原価計"
            lblUKEI.Text = "売価計"
        End If

        'UPD 2015/04/22 START -------------------------------------------------
        With objTemplate
            ' These caption prefixes come from the XML and are reapplied on every change, so the
            ' configured names override the template's own captions.
            .ColumnHeader_JAN.Value = mXml画面定義.XmlSYOHN & "コード*"
            .ColumnHeader_JAN_NM.Value = mXml画面定義.XmlSYOHN & "名称"
            .ColumnHeader_BUMON.Value = mXml画面定義.XmlBUMON & "*"
            .ColumnHeader_BUMON_NM.Value = mXml画面定義.XmlBUMON & "名称"
        End With
        'UPD 2015/04/22 END   -------------------------------------------------
        mrsMeisai.Template = objTemplate

    End Sub


    ' 次項目にフォーカス移動
    Private Sub subNextCtrl_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
       Handles chkItaku.KeyDown, chkTOKUBAI.KeyDown, chkPrint.KeyDown, cboKUBUN.KeyDown

        ' The arguments move forward through tab stops only, include nested controls, and wrap
        ' around at the end.
        If e.KeyCode = Keys.Enter Then

            '次項目へ
            Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If

    End Sub

    '-------------------------------------------------------------------------
    '　売上伝票の初期処理
    '-------------------------------------------------------------------------
    Private Sub txtDenp_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDenp.KeyDown
        Dim strMsg As String = ""

        ' Keys other than Enter are ignored, so the checks below run only when the user confirms
        ' the number.
        If e.KeyCode <> Keys.Enter Then Exit Sub

        '-----------------------------------------------------
        'データベースのセットシーケンス取得
        '-----------------------------------------------------
        If txtDenp.Text = "" Then
            ' An empty slip number is replaced with the next value from gobjCommDB's sequence.
            ' Refresh paints it at once, before any check message can appear.
            gobjCommDB.pfcGetSirtzSEQ_999()
            txtDenp.Text = gobjCommDB.mintSirtzSEQ_999.ToString
            txtDenp.Refresh()
        End If
        '***********************************************************************************
        '　ヘッダーキー項目チェック
        '***********************************************************************************
        If Not fncCheck_HeddaKeyValue() Then Exit Sub

        '***********************************************************************************
        '　既存データ検索
        '***********************************************************************************
        If genmMode = 処理Mode.新規 Then
            Dim lngCounter As Integer = 0

            ' Only new mode checks for an existing slip. The argument is True unless
            ' gblnNonCheckS_DATE is set. If a match is found, the routine exits with the header
            ' still editable.
            lngCounter = fncGetDenpCount(Not gblnNonCheckS_DATE)
            If 0 < lngCounter Then
                strMsg = "既にこの伝票はあります。 処理を中止します。"
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If
        ' These two inputs open only after the header checks pass, and in new mode after the
        ' duplicate check too.
        Me.txtUnsou.Enabled = True  'Add 2011/12/14
        Me.txtNEBIK.Enabled = True  'Add 2012/09/05

        '値引き以外は消費税入力許可　　'#1262 Add 2012/03/14
        If 0 < gintTAXKUBN And Me.lblSOUGAKU.Text = "" Then
            ' Tax can be edited only when gintTAXKUBN is positive and lblSOUGAKU is empty.
            ' txtSiire_Validated clears lblSOUGAKU when the supplier is not found.
            Me.txtTAX.Enabled = True
        Else
            Me.txtTAX.Enabled = False
        End If

        Select Case genmMode
            Case 処理Mode.新規
                '***********************************************************************************
                'プロパティー設定
                '***********************************************************************************
                Call sub処理区分Fkey設定(genmMode)
                'UPD 2017/06/02 START ------------------------------------------------------------------
                With Me
                    ' In new mode the key header inputs are locked, so the slip number just
                    ' checked cannot be paired with a different 区分, store or supplier.
                    .cboKUBUN.Enabled = False
                    .txtTenpo.Enabled = False
                    .cboTenpo.Enabled = False
                    .txtSiire.Enabled = False
                    .cboSiire.Enabled = False
                    .chkItaku.Enabled = False
                End With
                'UPD 2017/06/02 END   ------------------------------------------------------------------
                If mrsMeisai.RowCount = 0 Then
                    ' Users cannot add rows, so a new slip starts with a single row and the cursor
                    ' on its first cell.
                    mrsMeisai.RowCount = 1
                    GrapeCity.Win.MultiRow.SelectionActions.MoveToFirstCell.Execute(mrsMeisai)
                End If
                mrsMeisai.Focus()
            Case 処理Mode.変更, 処理Mode.削除
                ' In change and delete mode the slip is loaded and shown only while the grid is
                ' empty. If rows are already loaded, focus simply moves to the grid.
                If mrsMeisai.RowCount = 0 Then
                    If fncGet_1仕入伝票(False) Then
                        Call sub表示_1仕入伝票()
                    End If
                Else
                    mrsMeisai.Focus()
                End If
        End Select
    End Sub
    ''' *****************************************************************************
    ''' <summary>
    ''' 　　Validatedは対象からフォーカスが外れた時に発生
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' *****************************************************************************
    Private Sub txtTenpo_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTenpo.Validated
        ' The typed code is converted by fncCheck_CInt and looked up in gdtbTENPO. Refresh shows
        ' the name at once.
        Me.lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(Me.txtTenpo.Text))
        Me.lblTenpoNM.Refresh()

    End Sub

    ''' *****************************************************************************
    ''' <summary>
    '''      仕入先情報のセット
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' *****************************************************************************
    Private Sub txtSiire_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSiire.Validated

        ' When the lookup fails, the name shows 未登録 and lblSOUGAKU is cleared, which also makes
        ' tax editable again in txtDenp_KeyDown. On success, the labels are left to
        ' fncGetSiireInfo.
        If Not Me.fncGetSiireInfo(fncCheck_CInt(Me.txtSiire.Text)) Then
            Me.lblSiireNM.Text = "未登録"
            Me.lblSOUGAKU.Text = ""
        End If

    End Sub
    ''' *****************************************************************************
    ''' <summary>
    '''       担当ｺｰﾄﾞ未入力の場合 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' *****************************************************************************
    Private Sub txtTanto_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTanto.Validated
        Me.lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(Me.txtTanto.Text))
        Me.lblTantoNM.Refresh()
    End Sub
    ''' *****************************************************************************
    ''' <summary>
    '''      帳合先名称のセット
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' *****************************************************************************
    Private Sub txtTyouai_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTyouai.Validated

        Me.lblTyouaiNM.Text = fncGetNM_MyTable(gdtbTYOUAI, fncCheck_CInt(Me.txtTyouai.Text))
        Me.lblTyouaiNM.Refresh()

        ' A code of "0" is never flagged red, even when its name comes back 未登録.
        If Me.txtTyouai.Text <> "0" And Me.lblTyouaiNM.Text = "未登録" Then
            Me.lblTyouaiNM.BackColor = Color.Red
        Else

            'Add 2011/02/02 Start
            If genmMode = 処理Mode.変更 And 0 < Me.mrsMeisai.RowCount And _
               Me.lblTyouaiNM.BackColor = Color.Red Then
                If Me.lblTenpoNM.Text <> "未登録" And _
                   Me.lblSiireNM.Text <> "未登録" Then
                    Call subCheckUpdateMeisaiErr()
                End If

            End If
            'Add 2011/02/02 End

            Me.lblTyouaiNM.BackColor = Color.FromArgb(192, 255, 255)
        End If

    End Sub

    Private Sub txtSDate_Validated(sender As Object, e As EventArgs) Handles txtSDate.Validated
        Dim strMSG As String
        'ロック日チェック
        If gblnEnableLockDate_SDate Then
            ' Dates are compared as integers, and mblnChk_Cancel skips the check. Format places
            ' slashes after the fourth and sixth digits, so 12345678 shows as 1234/56/78. The
            ' value is not cleared; focus just returns to the box.
            If 0 < gintLockDate AndAlso fncCheck_CInt(Me.txtSDate.Text) <= gintLockDate AndAlso Me.mblnChk_Cancel = False Then
                strMSG = "仕入ロック日 " & Format(gintLockDate, "0000/00/00") _
                                      & " 以前は入力出来ません"
                MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtSDate.Focus()

            End If
        End If

    End Sub
    Private Sub txtDDate_Validated(sender As Object, e As EventArgs) Handles txtDDate.Validated
        Dim strMSG As String
        'ロック日チェック
        If gblnEnableLockDate_DDate Then
            ' This is the same lock-date rule as txtSDate_Validated, gated by its own flag,
            ' gblnEnableLockDate_DDate.
            If 0 < gintLockDate AndAlso fncCheck_CInt(Me.txtDDate.Text) <= gintLockDate AndAlso Me.mblnChk_Cancel = False Then
                strMSG = "仕入ロック日 " & Format(gintLockDate, "0000/00/00") _
                                      & " 以前は入力出来ません"
                MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtDDate.Focus()

            End If
        End If

        'Mod 2016/05/14  伝票上下限チェック対応 START
        Dim dtTODAY_L As DateTime, dtTODAY_U As DateTime
        Dim dtDDATE As DateTime

        ' This check runs independently of the lock-date check above, so both messages can appear.
        ' Text that is not a date skips it.
        If gintCheckDDATE > 0 _
            AndAlso IsDate(Me.txtDDate.Text) Then
            ' With gintCheckDDATE = 3, any slip date more than three months before or after today
            ' triggers a warning only. Focus stays where it is, and StrConv shows the 3 as a
            ' full-width ３.
            dtTODAY_L = Today.AddMonths(-1 * gintCheckDDATE)
            dtTODAY_U = Today.AddMonths(gintCheckDDATE)

            dtDDATE = CDate(txtDDate.Text)
            If dtDDATE < dtTODAY_L Or _
                dtTODAY_U < dtDDATE Then
                strMSG = "入力の伝票日付が本日より " & _
                         StrConv(gintCheckDDATE.ToString, VbStrConv.Wide, 0) & _
                         "ヶ月以上違います" & vbNewLine & vbNewLine &
                         "                " & _
                         "ご確認ください"
                MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
        'Mod 2016/05/14  伝票上下限チェック対応 END
    End Sub
End Class
