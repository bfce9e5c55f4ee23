' Drives a form through its function-key panel: F11 picks a CSV file, F10 reads it and counts rows
' as OK, OK-with-error and NG, and F12 runs the main step. The other keys open report, CSV-export,
' settings and item-edit forms. F13 opens a master lookup that sets the staff member, with a
' password check when one is set. A load stores rows in gudtURTZ, and the export later reads them
' back. The load leaves the read file open and marks it with lock flags until 中止 (F3), a failed
' load or closing the form.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text

Partial Public Class mFrmH0591MT
    Inherits System.Windows.Forms.Form

#Region " ファンクションキーパネル 押されたキーを通知 "
    ''' <summary>
    ''' Runs the action for the key number raised by the panel. After a load, the F-key flags set in
    ''' case 10 decide which of these actions the user can reach.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal intKey As Integer) _
        Handles CntFP.cntFkey_Down

        Select Case intKey

            '終了
            Case 1
                Me.Close()
                '再読込
            Case 3
                ' 中止 after a load: the files that the load locked are let go, so F10 can read again.
                If gblnRead_File_Lock Then Fs_READ.Close()
                If gblnOK_File_Lock Then Fs_OK.Close()
                If gblnNG_File_Lock Then Fs_NG.Close()
                ' The flags are cleared here so that the cleanup in FncCSV読込処理 does not close
                ' these streams a second time.
                gblnRead_File_Lock = False : gblnOK_File_Lock = False : gblnNG_File_Lock = False
                sub画面初期化()
            Case 5

                Dim obj As New mFrmRptPrint
                ' gintPrintType tells mFrmRptPrint which output to make. F5 sets 1, F6 sets 2 and
                ' F7 sets 3.
                gintPrintType = 1
                obj.ShowDialog()
                obj = Nothing
                'ＣＳＶ書出し
            Case 6
                Dim frm As New mFrmRptPrint
                gintPrintType = 2
                With gobjCommDB
                    ' Message 24 is shown before the report dialog opens and message 25 after it
                    ' closes.
                    If .FncGET_MSG(24, 24) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                CntFP.cntsubFP_Disp(5)
                CntFP.Refresh()

                frm.ShowDialog()
                frm = Nothing

                With gobjCommDB
                    If .FncGET_MSG(25, 25) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)

            Case 7
                Dim obj As New mFrmRptPrint

                Dim intResult As Integer

                With gobjCommDB
                    If .FncGET_MSG(28, 28) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If

                End With

                CntFP.cntsubFP_Disp(5)

                ' The report form opens in mode 3 only when FncPDFFile_Out returns 0.
                intResult = FncPDFFile_Out()


                If intResult = 0 Then
                    gintPrintType = 3
                    obj.ShowDialog()
                    obj = Nothing
                End If

            Case 8

                ' Writes only the rows of the last load that carry an error flag; see
                ' fncCSV_Write_Item.
                subＣＳＶ書出処理()

            Case 9
                Dim frm As New FrmH0591MT_変更
                ' Opens the edit form in view-only mode, without the screen definition that F21
                ' passes in.
                frm.gblnRead_only = True
                frm.ShowDialog()
                frm = Nothing
                CntFP.cntsubFP_Disp(1)

            Case 11
                ' On success, the chosen file becomes gstrReadFile, which F10 then reads. On a
                ' failed or cancelled pick, the screen is reset.
                If Not FncCSV検索処理() Then

                    sub画面初期化()
                Else
                    txtRead_File.Text = gstrCSV_File_Name
                    gstrReadFile = gstrCSV_File_Name
                End If

            Case 10
                If Not FncCSV読込処理() Then

                    sub画面初期化()
                Else


                    ' These labels show the plain "#0" format, while the load loop used "#,##0".
                    ' So 1,234 shows as 1234 here.
                    lblOK_Co.Text = Format(gintOK_Co, "#0")
                    lblOKNG_Co.Text = Format(gintOKNG_Co, "#0")
                    lblNG_CO.Text = Format(gintNG_Co, "#0")

                    ' After a load, F1, F3, F9, F10, F11, F13, F17 and F21 are set here; F1 and
                    ' F3 (中止, back to the start screen) are left on.
                    Fkey(1) = True
                    Fkey(3) = True
                    ' F5–F8 are turned on only when there are error rows. Example: OK 10, OKNG 0,
                    ' NG 0 gives 0, so F5–F8 go off.
                    If gintOKNG_Co + gintNG_Co = 0 Then
                        Fkey(5) = False
                        Fkey(6) = False
                        Fkey(7) = False
                        Fkey(8) = False
                    Else
                        Fkey(5) = True
                        Fkey(6) = True
                        Fkey(7) = True
                        Fkey(8) = True

                    End If

                    Fkey(10) = False
                    Fkey(9) = False
                    Fkey(11) = False
                    ' F12 runs Fnc実行処理 and is on only when some rows can be processed. With the
                    ' same counts, 10 + 0 gives F12 on, and the focus moves to it.
                    If gintOK_Co + gintOKNG_Co = 0 Then
                        Fkey(12) = False
                    Else
                        Fkey(12) = True

                    End If
                    Fkey(13) = False
                    Fkey(21) = False
                    Fkey(17) = False

                    subFkey_Function()
                    CntFP.cntsubFP_Focus(12)

                End If


            Case 12
                Fnc実行処理()
            Case 13

                ' The cancel flag is set first. subTANTO_Get then skips its check unless the
                ' lookup below picks a staff member and clears the flag.
                mblnChk_Cancel = True

                subHome_Key_Down(0)

            Case 17
                Dim frm As New FrmH0591MT_設定
                frm.ShowDialog()
                frm = Nothing
                CntFP.cntsubFP_Disp(1)

            Case 21
                Dim frm As New FrmH0591MT_変更
                ' F21 passes the screen definition and opens the form in edit mode. When the form
                ' reports that settings were saved, the screen is rebuilt.
                frm.mXml画面定義 = mXml画面定義
                frm.gblnRead_only = False
                frm.ShowDialog()
                '項目表示処理

                If frm.gblnSetFlag Then
                    sub画面初期化()


                End If
                frm = Nothing

                CntFP.cntsubFP_Disp(1)

        End Select

    End Sub

#End Region

    Private Sub sub処理区分画面設定()


    End Sub

#Region " サブルーチン （ＨＯＭＥキーが押された時の処理） "
    ''' <summary>
    ''' Opens the master picker for the master number kept in gudt項目Data(intTag).intColam. The
    ''' picker gets no range conditions, so both condition flags are False and the height block
    ''' below has no effect.
    ''' </summary>
    Private Sub subHome_Key_Down(ByVal intTag As Integer)



        Dim intMASTER As Integer = gudt項目Data(intTag).intColam


        Dim frm As frmMASTER_GET.mfrmMASTER_GET

        frm = New frmMASTER_GET.mfrmMASTER_GET
        With frm
            .mobjCmn = gobjCommDB
            .mcnnMate = gobjCommDB.mcnnMate


            .mblnInCond1_Flag = False
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0

            .mblnInCond2_Flag = False
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0

            .mintInMaster = intMASTER
            .mintInKaisya = gintIni会社
            mblnChk_Cancel = True
        End With


        If frm.mblnInCond1_Flag Then
            frm.Height = 500
            If frm.mblnInCond2_Flag Then
                frm.Height = 525
            End If
        End If



        frm.ShowDialog()

        ' Only master 14 is handled. Case 25 and any other master number are taken without action.
        If frm.mblnOutFlag Then
            Select Case frm.mintInMaster
                Case 14
                    ' The picked code goes to header field 8 as four digits. subTANTO_OK later
                    ' rewrites it as five digits.
                    CntHP.mcntHP_NAME(8) = Format(frm.mlngOutCD, "0000")
                    mblnChk_Cancel = False

                    ' True asks for a password check. The focus then moves to the next control and
                    ' the F-keys are refreshed.
                    subTANTO_Get(True)
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)

                    subFkey_Function()
                Case 25

            End Select
        Else
            ' A cancelled pick refreshes the F-keys only for tag 0. That is the tag that F13 and
            ' subTANTO_Get pass.
            If intTag = 0 Then
                subFkey_Function()
            End If
        End If

        frm = Nothing

    End Sub
#End Region

#Region " サブルーチン （   ） "
    ''' <summary>
    ''' Checks the staff code in header field 8 for the company in gintIni会社. mblnERR_On stays True
    ''' unless subTANTO_OK accepts the code.
    ''' </summary>
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)

        Dim lngTANTO As Long
        Dim blnRtn As Boolean

        mblnERR_On = True

        ' A set cancel flag skips the whole check, but the header is still redrawn and the flag is
        ' cleared at the end.
        If Not mblnChk_Cancel Then

            lngTANTO = CntHP.mcntHP_NAME(8)

            With gobjTanto

                .mintKAISYA = gintIni会社
                .mlngCD = lngTANTO
                blnRtn = .fncTANTO_Check()
            End With

            If blnRtn Then
                If Not blnCheck Then
                    subTANTO_OK(lngTANTO)
                Else
                    ' A stored password of 0 means no prompt. Otherwise the dialog's value must
                    ' equal the stored one.
                    If gobjTanto.mintPassWord = 0 Then
                        subTANTO_OK(lngTANTO)
                    Else
                        gobjPassWord.ShowDialog()
                        If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                            subTANTO_OK(lngTANTO)
                        Else
                            MsgBox("パスワードが違います。担当者入力できません")
                            mblnERR_On = True
                            ' A wrong password or an unknown code reopens the picker. A new pick
                            ' calls this method again, so the loop ends only on a valid pick or a
                            ' cancel.
                            subHome_Key_Down(0)
                        End If

                    End If
                End If
            Else

                CntHP.mcntHP_NAME(9) = "担当者未登録"

                mblnERR_On = True

                subHome_Key_Down(0)

            End If
        End If

        CntHP.mcntHP_Disp()

        mblnChk_Cancel = False

    End Sub
#End Region

#Region " サブルーチン （   ） "
    Private Sub subTANTO_OK(ByVal lngTANTO As Long)

        ' Example: code 123 is shown as "00123" and becomes the current staff member and level,
        ' which FormClosed saves.
        CntHP.mcntHP_NAME(8) = Format(lngTANTO, "00000")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name
        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel
        mblnERR_On = False
    End Sub
#End Region

    Private Sub mFrmH0591MT_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        With gobjCommDB

            ' The staff member, level and last CSV folders are written into Xml初期設定 before psb共通終了
            ' runs. The connection is closed after that, and only if mblnDBOpen is set.
            .Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
            .Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")

            .Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
            .Xml初期設定.XmlCSV_READ_PATHLast = gstrIniCSV_READ_PATHLast
        End With

        gobjCommDB.psb共通終了()

        If mblnDBOpen Then
            gobjCommDB.mcnnMate.Close()
        End If
        gobjCommDB = Nothing

        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing

        gobjSystm = Nothing
        gobjMaker = Nothing
        gobjClass = Nothing
        gobjHinban = Nothing
        gobjSname = Nothing
        gobjSyohn = Nothing

        gobjTaxMF = Nothing
        gobjRegMF = Nothing
        gobjKMF = Nothing
        gobjMIXMT = Nothing

        gobjPassWord = Nothing

        gobjJan = Nothing
        gFrm店舗選択 = Nothing
        gobjURTZ = Nothing

    End Sub

    ''' <summary>
    ''' Opens the CSV pick dialog through gobjCommDB and returns True when a file was chosen. Its
    ''' name is then left in gstrCSV_File_Name.
    ''' </summary>
    Private Function FncCSV検索処理() As Boolean
        Dim blnOK As Boolean

        blnOK = True

        With gobjCommDB
            .mstrCSV_Read_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
            ' A setting of 1 starts the dialog in the last folder used. Any other value starts it
            ' in the configured folder.
            If gintIniCSV_READ_Last = 1 Then
                .mstrCSV_Read_Path = gstrIniCSV_READ_PATHLast
            Else
                .mstrCSV_Read_Path = gstrIniCSV_READ_PATH
            End If

            .mstrCSV_Read_File_Name = "*.CSV"
            .mstrCSV_Raed_Name = "*.CSV"

            ' This assignment replaces the title set above, so only this file-name style value
            ' reaches pfcCSV_READ_Main.
            .mstrCSV_Read_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"

            .pfcCSV_READ_Main()
            ' Statuses 1 and 2 show messages 21 and 22. Status 3 fails without a message. Any
            ' other status keeps the initial True without updating gstrCSV_File_Name.
            Select Case .mintCSV_Read_Status
                Case 0
                    blnOK = True
                    gstrCSV_File_Name = .mstrCSV_Read_File_Name
                Case 1
                    With gobjCommDB
                        If .FncGET_MSG(21, 21) Then
                            CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With

                    CntFP.cntsubFP_Disp(5)
                    blnOK = False
                Case 2
                    With gobjCommDB
                        If .FncGET_MSG(22, 22) Then
                            CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    CntFP.cntsubFP_Disp(5)
                    blnOK = False
                Case 3
                    blnOK = False
            End Select


        End With

        Return blnOK

    End Function

    ''' <summary>
    ''' Picks an output file, then writes the header and error rows. The chosen folder is remembered
    ''' only when every write succeeds.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intCSV_Result As Integer

        With gobjCommDB
            If .FncGET_MSG(26, 26) Then
                CntFP.mcntFPstrMsg = .mstrMsg_1

            End If
        End With

        CntFP.cntsubFP_Disp(5)


        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH

        End If

        ' The default name is the header title with full- and half-width spaces removed, then "_",
        ' the program id and ".csv".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        gobjCommDB.pfcCSV_Write_Main()
        intCSV_Result = gobjCommDB.mintCSV_Write_Status

        Select Case intCSV_Result

            ' Status 0 writes the title line, the column line and then the rows. Each step stops
            ' the chain if it fails.
            Case 0

                If fncCSV_Write_Head() Then
                    If fncCSV_Write_Item() Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) Then
                                CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With

                        CntFP.cntsubFP_Disp(5)
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If

                End If


            Case 1

                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1

                    End If
                End With

                CntFP.cntsubFP_Disp(5)

            Case 2
                With gobjCommDB
                    If .FncGET_MSG(23, 23) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With

                CntFP.cntsubFP_Disp(5)

            ' Status 1 shows message 21 and status 2 shows 23. Any other failing status shows the
            ' general message 20.
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1

                    End If
                End With
                CntFP.cntsubFP_Disp(5)


        End Select


    End Sub


    Private Function fncCSV_Write_Head() As Boolean

        Dim strTitle As String
        ' Example: a title of "売上 一覧" gives "売上一覧(" + gstrPGMID + ")" followed by CRLF.
        strTitle = Replace(Replace(gHeaderTitle, "　", ""), " ", "") + "(" + gstrPGMID + ")" + vbCrLf

        ' The first line is written with False as the second argument, while the column line and
        ' the data rows pass True.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strTitle) Then

            If fncCSV_Write_Title() Then
            Else
                Return False

            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False

        End If
        Return True

    End Function

    Private Function fncCSV_Write_Title() As Boolean

        Dim strItem As String
        strItem = ""
        With gudt帳票ヘッダー項目Data(0)
            strItem = strItem & .mstrHeaderNm1 & ","
            strItem = strItem & .mstrHeaderNm2 & ","
            strItem = strItem & .mstrHeaderNm3 & ","
            strItem = strItem & .mstrHeaderNm4 & ","
            strItem = strItem & .mstrHeaderNm5 & ","
            strItem = strItem & .mstrHeaderNm6 & ","
            strItem = strItem & .mstrHeaderNm7 & ","
            ' Eight column names are joined, each followed by a comma, so the line ends with a
            ' trailing comma.
            strItem = strItem & .mstrHeaderNm8 & ","

        End With

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strItem) Then
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False

        End If


        Return True
    End Function

    ''' <summary>
    ''' Writes one CSV line for each loaded row whose mintERR is not 0. Slot 0 of gudtURTZ is
    ''' skipped, since the load starts from a ReDim to a single slot.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean

        Dim blnCHK As Boolean
        Dim i As Integer

        Dim strItem As String


        blnCHK = True


        ' Example: a Length of 5 gives rows 1–4 and a bar maximum of 4. After the loop i is 5, so
        ' the last update sets the bar to 4.
        CntFP.mcntFPintPbar(0) = gudtURTZ.Length - 1
        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)

        For i = 1 To gudtURTZ.Length - 1
            With gudtURTZ(i)
                strItem = ""
                If .mintERR <> 0 Then
                    strItem = strItem & Format(i, "#0") & ","
                    strItem = strItem & Format(.mintSDATE, "#0") & ","
                    strItem = strItem & Format(.mintTENPO, "#0") & ","

                    strItem = strItem & Format(.mintREGNO, "#0") & ","
                    strItem = strItem & Format(.mintDENP, "#0") & ","
                    strItem = strItem & Format(.mintGYO, "#0") & ","
                    strItem = strItem & Format(.mlngJAN, "#0") & ","
                    ' An error code of 9 is labelled 未処理エラー and any other non-zero code 処理エラー.
                    ' Each line has nine fields: row index, date, store, register, slip, line,
                    ' JAN, error kind and error text.
                    If .mintERR = 9 Then
                        strItem = strItem & "未処理エラー,"
                    Else
                        strItem = strItem & "処理エラー,"

                    End If
                    strItem = strItem & .mstrErr & ","
                    If FncCSV_Write(strItem) Then
                        CntFP.mcntFPintPbar(1) = i
                        CntFP.cntsubFP_Disp(6)

                    Else
                        blnCHK = False
                        ' The first failed write ends the method at once. It returns False, and
                        ' the progress bar stays at the last row written.
                        Exit Function
                    End If
                End If
            End With
        Next

        CntFP.mcntFPintPbar(1) = i - 1
        CntFP.cntsubFP_Disp(6)
        CntFP.Refresh()

        Return blnCHK

    End Function

    ''' <summary>
    ''' Appends one line through pfcCSV_Write_Item. On failure it shows message 20 and returns
    ''' False.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean
        FncCSV_Write = True
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) Then
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            FncCSV_Write = False

        End If

    End Function

    ''' <summary>
    ''' Reads gstrReadFile and shows the counts. On success the file is left open and locked; on
    ''' failure every locked stream is released.
    ''' </summary>
    Private Function FncCSV読込処理() As Boolean
        Dim blnOK As Boolean

        blnOK = True
        CntFP.mcntFPstrMsg = "ＣＳＶファイル読込処理中です。"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()
        gobjCommDB.psbログ出力("読込処理開始しました。")
        ' When rbnERROff is checked, the error type is 9; otherwise it is 1.
        If rbnERROff.Checked Then
            gintERRType = 9
        Else
            gintERRType = 1
        End If

        If FncFile_Check() Then
            ' FncFile_Check must leave Fs_READ open. It is closed here so that the StreamReader
            ' can open the file, and opened again below with ReadWrite to hold it until 中止 or
            ' close.
            Fs_READ.Close()
            blnOK = FncCSV読込処理_GO()
            lblOK_Co.Text = Format(gintOK_Co, "#0")
            lblOKNG_Co.Text = Format(gintOKNG_Co, "#0")
            lblNG_CO.Text = Format(gintNG_Co, "#0")
            gobjCommDB.psbログ出力("読込処理正常件数 ," & Format(gintOK_Co, "#0") & "件")
            gobjCommDB.psbログ出力("読込処理未処理エラー件数 ," & Format(gintNG_Co, "#0") & "件")

            Fs_READ = File.Open(gstrReadFile, FileMode.Open, FileAccess.ReadWrite)
            gblnRead_File_Lock = True
        Else
            blnOK = False
        End If
        If Not blnOK Then
            ' On a failed check or read each stream is closed only if its lock flag is set. The
            ' flag is then cleared so a later load does not close it twice.
            If gblnRead_File_Lock Then
                Fs_READ.Close()
                gblnRead_File_Lock = False
            End If
            If gblnOK_File_Lock Then
                Fs_OK.Close()
                gblnOK_File_Lock = False
            End If
            If gblnNG_File_Lock Then
                Fs_NG.Close()
                gblnNG_File_Lock = False
            End If

        End If
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        FncCSV読込処理 = blnOK

    End Function
    '**************************************************************
    '処理概要   CSV読込処理
    '返り値     True:対象ワーク・帳票有
    '**************************************************************
    Private Function FncCSV読込処理_GO() As Boolean
        Dim sr As StreamReader
        Dim strRecord As String()
        Dim intLine As Integer
        Dim strLine As String
        Dim intBody_CNT As Integer

        FncCSV読込処理_GO = True
        sr = New System.IO.StreamReader(gstrReadFile _
            , System.Text.Encoding.Default)

        intBody_CNT = 0

        gintOK_Co = 0
        gintOKNG_Co = 0
        gintNG_Co = 0

        intLine = 0

        ReDim gudtURTZ(0)
        ' The progress maximum is the integer in lblRead_Co, so that label must hold a number
        ' before a load.
        CntFP.mcntFPintPbar(0) = CInt(Trim(lblRead_Co.Text))
        CntFP.mcntFPintPbar(1) = 0
        CntFP.cntsubFP_Disp(6)
        CntFP.Refresh()
        Do While sr.Peek() <> -1
            strLine = sr.ReadLine()
            strRecord = Split(strLine, ",")
            intLine = intLine + 1


            If intLine = 1 Then
                If gint1LineFlag > 0 And intLine = 1 And Not gstr種別 = "" Then
                    If Trim(strRecord(0)) <> Trim(gstr種別) Then
                        If gblnAutoRun = False Then
                            MsgBox("ファイルの種別が違います。")
                        End If
                        FncCSV読込処理_GO = False
                        Exit Do
                    End If

                End If

                If gint1LineFlag > 0 Or gint2LineFlag > 0 Then
                Else
                    intBody_CNT = intBody_CNT + 1
                    FncCSV_Data_処理(strLine, intBody_CNT)
                End If
            End If

            If intLine = 2 Then
                If gint1LineFlag > 0 And gint2LineFlag > 0 Then
                Else
                    intBody_CNT = intBody_CNT + 1
                    FncCSV_Data_処理(strLine, intBody_CNT)
                End If
            End If

            If intLine > 2 Then
                intBody_CNT = intBody_CNT + 1
                FncCSV_Data_処理(strLine, intBody_CNT)
            End If

            ' The labels are redrawn every 100 body rows. Skipped header lines also trigger it,
            ' since a body count of 0 gives 0 Mod 100 = 0.
            If intBody_CNT Mod 100 = 0 Then
                lblOK_Co.Text = Format(gintOK_Co, "#,##0")
                lblOKNG_Co.Text = Format(gintOKNG_Co, "#,##0")
                lblNG_CO.Text = Format(gintNG_Co, "#,##0")
                lblOK_Co.Refresh()
                lblOKNG_Co.Refresh()
                lblNG_CO.Refresh()
            End If
            CntFP.mcntFPintPbar(1) = intBody_CNT
            CntFP.cntsubFP_Disp(6)
        Loop

        ' Row sequencing runs only on a load that passed the type check. The reader is closed
        ' either way.
        If FncCSV読込処理_GO Then SubITEM_SEQ_Set()

        sr.Close()

        lblOK_Co.Text = Format(gintOK_Co, "#,##0")
        lblOKNG_Co.Text = Format(gintOKNG_Co, "#,##0")
        lblNG_CO.Text = Format(gintNG_Co, "#,##0")
        lblOK_Co.Refresh()
        lblOKNG_Co.Refresh()
        lblNG_CO.Refresh()

    End Function


End Class
