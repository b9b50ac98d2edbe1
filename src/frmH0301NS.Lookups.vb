' Adds lookup and checking helpers to the form. fnc検索ByMasterGet sets up the shared lookup form
' gFrmMs_Get from a master number, shows it modally, then reads back the chosen code and name.
' fncCheck同一発注日 and fncGetDenpCount each write a key into the shared gobjHACY or gobjSITZ object
' before calling its check method, so each call overwrites that object's key fields. fncGetSIDENP
' scans detail rows and returns their common slip number, or -1.
Option Explicit On
Imports System.Data.OleDb
Imports GrapeCity.ActiveReports
Imports Oracle.DataAccess.Client

Partial Public Class frmH0301NS
    Inherits System.Windows.Forms.Form

	'構造体定義
    Structure XmlData
        Dim Xml名称 As String
        Dim XmlTitle As String
        Dim XmlMyPrinter As String
        Dim Xml区分 As String
        Dim Xml委託仕入 As String
        Dim Xml特売仕入 As String
        Dim Xml伝票印刷 As String
        Dim Xml店舗 As String
        Dim Xml仕入先 As String
        Dim Xml担当者 As String
        Dim Xml備考 As String
        Dim Xml帳合先 As String
        Dim Xml処理日付 As String
        Dim Xml伝票日付 As String
        Dim Xml伝票番号 As String
        Dim Xml発注伝番 As String
        ''' <summary>
        ''' The lookup method uses XmlTENPO and XmlSIIRE as the caption before the colon of the
        ''' first search condition.
        ''' </summary>
        Dim XmlTENPO As String
        Dim XmlBUMON As String
        Dim XmlSIIRE As String
        Dim XmlSYOHN As String
        Dim XmlTANTO As String
    End Structure

    '画面定義XMLデータセット

    ''' <summary>
    ''' マスタ参照処理
    ''' </summary>
    ''' <param name="intMaster">参照するマスタを定数にて指定
    ''' ※intMaster<0の場合は引数設定利用</param>
    ''' <param name="lblNM"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fnc検索ByMasterGet(ByVal intMaster As Integer, _
                                        Optional ByVal lblNM As Label = Nothing) As Long

        ' Stays -1 unless the dialog reports a selection through mblnOutFlag.
        Dim lngRtn_Code As Long = -1

        With gFrmMs_Get

            ' gFrmMs_Get is shared across calls, so both condition slots are cleared first;
            ' otherwise a range from an earlier lookup would carry over.
            .mblnInCond1_Flag = False
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0
            .mblnInCond2_Flag = False
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0

            ' A negative number opens the master with the same absolute value but asks for special
            ' handling afterwards. For example, -14 opens master 14, which has no case below and
            ' so no condition.
            If intMaster < 0 Then
                .mintInMaster = intMaster * (-1)
            Else
                .mintInMaster = intMaster
            End If

            .mintInKaisya = gintIni会社

            Select Case .mintInMaster

                '店舗マスタ
                Case 3

                    ' Store codes may be searched from 0 to 999.
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = mXml画面定義.XmlTENPO & ":"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 999

                    '分類マスタ
                Case 5

                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "分類:"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 9999

                    '仕入先マスタ
                Case 8

                    .mblnInCond1_Flag = True
					.mstrInCond1_Name = mXml画面定義.XmlSIIRE & ":"
                    ' Supplier codes start at 1, unlike the other ranges.
                    .mlngInCond1_From = 1
                    .mlngInCond1_To = 999999
            End Select

            '検索条件の設定有無で画面の大きさを調整
            If .mblnInCond1_Flag = True Then

                '条件設定が１つ
                .Height = 500

                '条件設定が２つ
                If .mblnInCond2_Flag = True Then
                    ' Height is 500 with one condition and 525 with two; with no condition it
                    ' keeps whatever value it already had.
                    .Height = 525
                End If

            End If

        End With

        ' The flag is true only while the modal dialog is open.
        mblnChk_Cancel = True

		'マスタ参照画面の表示 
		gFrmMs_Get.ShowDialog()
		Me.Refresh()

		mblnChk_Cancel = False

        With gFrmMs_Get

            If .mblnOutFlag = True Then

				' Switches on the signed argument, so -14 takes its own branch apart from 14.
				Select Case intMaster
					' Puts the chosen code into CntHP.mcntHP_NAME(8), then calls
					' subTANTO_Get(True) on it instead of moving focus.
					Case -14
						'担当者コードを直接セット
                        Me.CntHP.mcntHP_NAME(8) = .mlngOutCD.ToString
                        subTANTO_Get(True)

					' Case 5 does nothing, so focus stays where it is.
					Case 5

					Case Else
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

				End Select

                lngRtn_Code = .mlngOutCD

                If Not lblNM Is Nothing Then
                    ' The label gets the chosen name with trailing blanks removed.
                    lblNM.Text = .mstrOutNM.TrimEnd()
                End If

            End If
        End With

        Return lngRtn_Code

    End Function

    ''' <summary>
    ''' 発注NO=0時の再採番時Check
    ''' </summary>
    ''' <param name="objHacyDenp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncCheck同一発注日(ByVal objHacyDenp As clsHACY.ClsHACY) As Boolean

        Dim blnRtn As Boolean = False

        Dim lngRead_Data As Integer

        ' The row count of the passed slip, compared below with the count gobjHACY reports.
        lngRead_Data = objHacyDenp.mintM_Raed_Max

		'--------------------------------------------------------
		'Read Start-----------------------------
        gobjHACY.mintKaisya = gintIni会社
		' Every key part comes from the passed slip except the slip type, which is fixed at 1.
		With gobjHACY.mudtKey
			'会社コード
			.intKAISYA = gintIni会社

			'処理日付
			.intS_DATE = objHacyDenp.mudtKey.intS_DATE
			'店舗コード
			.intTENPO = objHacyDenp.mudtKey.intTENPO
			'伝票区分
			.intKUBN = 1
			'仕入先コード
			.intSIIRE = objHacyDenp.mudtKey.intSIIRE

			'伝票番号
			.intDENP = objHacyDenp.mudtKey.intDENP

		End With
		'Read---------------------------------

		If lngRead_Data = gobjHACY.FncHACYU_Check(False) Then
			' True only when FncHACYU_Check(False) returns exactly mintM_Raed_Max.
			blnRtn = True
		End If

		Return blnRtn


	End Function

    ''' <summary>
    ''' 当日発注分の伝票NO取得
    '''   key条件：会社・店コード・発注日・区分全て（ex.特売）
    ''' </summary>
    ''' <param name="blnFullKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetDenpCount(ByVal blnFullKey As Boolean) As Integer

        Dim intKubn As Integer = 1
        Dim intS_Date As Integer

        '条件セット
        intS_Date = fncCheck_CInt(Me.txtSDate.Text)

        '検索
        gobjSITZ.mintKaisya = gintIni会社
        With gobjSITZ.mudtKey
            .intKAISYA = gintIni会社
            ' When blnFullKey is False, the processing date becomes 0 instead of the date on
            ' screen.
            .intS_DATE = IIf(blnFullKey = True, intS_Date, 0)
            .intTENPO = fncCheck_CInt(Me.txtTenpo.Text)
            .intKUBN = intKubn
            .intSIIRE = fncCheck_CInt(Me.txtSiire.Text)
            .intDDATE = fncCheck_CInt(Me.txtDDate.Text)
            .intDENP = fncCheck_CInt(Me.txtDenp.Text)
        End With

        '同じキーの伝票数を取得
        Return gobjSITZ.FncSITZ_Check_SEQ()

    End Function

    ''' <summary>
    ''' 伝票枚数取得(発注日・店・区分が一致する他伝票を取得)
    '''     ※再採択時に利用
    ''' </summary>
    ''' <param name="udtM"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncGetSIDENP(ByVal udtM() As clsHACY.ClsHACY.Data_M, _
                                  ByVal intReadMax As Integer) As Integer

        Dim intI As Integer                 '明細行
        Dim intM_Sidenp As Integer          'M数
        Dim intM_Sidenp_OLD As Integer      'M数(前回)
        Dim blnData As Boolean              '初回フラグ
        Dim blnSiDenpFlg As Boolean         'M数NG用フラグ
        Dim bln出荷数一致 As Boolean          '出荷数一致フラグ

        intM_Sidenp = 0
        intM_Sidenp_OLD = 0
        blnData = False
        blnSiDenpFlg = False
        bln出荷数一致 = True

        ' Rows run from 1 to intReadMax, so element 0 is never read; with intReadMax 0 the loop is
        ' skipped and 0 is returned.
        For intI = 1 To intReadMax

            '出荷数判定
            If udtM(intI).decKOSU <> udtM(intI).decSIKOSU Then
                bln出荷数一致 = False
            End If

            intM_Sidenp = udtM(intI).intSIDENP

            ' For example, slip numbers 5, 5, 6 set the flag at the third row; the first row never
            ' sets it because blnData is still False there.
            If blnData = True And intM_Sidenp_OLD <> intM_Sidenp Then
                blnSiDenpFlg = True
            End If

            blnData = True

            intM_Sidenp_OLD = intM_Sidenp

        Next

        'データの連番が取れていないもしくは出荷数が全て入力されていない場合「-1」編集
        If blnSiDenpFlg = True Or bln出荷数一致 = False Then

            ' Any mismatch in slip number, or any row whose KOSU differs from SIKOSU, makes the
            ' result -1.
            intM_Sidenp = -1

        End If

        Return intM_Sidenp

    End Function

End Class
