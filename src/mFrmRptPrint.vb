Option Explicit On

Imports System.Drawing.Printing
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

''' <summary>
''' エラーリスト（画面・プリンター・ＰＤＦ）
''' gintPrintType 1:画面（プレビュー） 2:プリンター（gstrPrinterNm、無ければ既定） 3:ＰＤＦ（gobjCommDB.mstrCSV_Write_File_Name）
''' gudtURTZ の mintERR が 0 以外の行を、F8（エラーCSV）と同じ列で出力する。
''' １頁の描画は subPage_Draw だけで、画面・プリンター（Graphics）とＰＤＦ（XGraphics）で共用する。
''' 画面は頁の画像を PictureBox に出す（Mono の PrintPreviewControl はプリンターが無いと
''' MessageBox を出し、横向きの頁も縦で切れるため使わない）。
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

    '頁は A4 横、座標はポイント（1/72 インチ）
    Private Const mdblPAGE_W As Double = 842
    ''' <summary>
    ''' The page is A4 landscape, so the height is the short side: 842 by 595 points is 297 by 210
    ''' mm.
    ''' </summary>
    Private Const mdblPAGE_H As Double = 595
    ''' <summary>
    ''' With a 36-point margin each side the usable width is 842 - 72 = 770 points, which is exactly
    ''' the sum of the nine column widths below.
    ''' </summary>
    Private Const mdblMARGIN As Double = 36
    Private Const mdblROW_H As Double = 15
    ''' <summary>
    ''' The heading row sits one row plus 4 points above this, at 98 - 15 - 4 = 79. The 30th detail
    ''' row starts at 98 + 29 × 15 = 533 and ends at 548, inside the bottom margin at 559.
    ''' </summary>
    Private Const mdblROW_TOP As Double = 98          '明細１行目
    ''' <summary>
    ''' PageCount divides the detail rows by this value and rounds up, so 61 rows give (61 + 29) \
    ''' 30 = 3 pages.
    ''' </summary>
    Private Const mintROW_MAX As Integer = 30          '１頁の明細行数
    Private Const mdblFONT_SIZE As Double = 9
    Private Const mdblTITLE_SIZE As Double = 14

    '列：ライン,処理日,店舗,レジ番号,伝票番号,行,商品,エラータイプ,エラー内容
    Private ReadOnly mdblColW() As Double = {45, 60, 45, 50, 60, 35, 100, 70, 305}
    ''' <summary>
    ''' One flag per column, indexed in step with mdblColW. The seven numeric columns are
    ''' right-aligned and the error type and error text are left-aligned. Both arrays and every row
    ''' array must hold at least nine entries, because subRow_Draw reads all three with the same
    ''' index.
    ''' </summary>
    Private ReadOnly mblnColR() As Boolean = {True, True, True, True, True, True, True, False, False}

    ''' <summary>
    ''' Nothing means the rows are not built yet; PageCount builds them on first use. Load resets
    ''' the field to Nothing, so each showing of the form reads gudtURTZ afresh.
    ''' </summary>
    Private mlstRows As List(Of String())              '明細（列ごとの文字列）
    ''' <summary>
    ''' BeginPrint resets this to 0 and PrintPage adds one before drawing, so printing always starts
    ''' at page 1.
    ''' </summary>
    Private mintPage As Integer                        '印刷中の頁
    Private mintDispPage As Integer                    '画面の頁
    ''' <summary>
    ''' WithEvents is needed for the Handles clauses on BeginPrint and PrintPage.
    ''' </summary>
    Private WithEvents mdocPrint As New PrintDocument

    Private picPage As PictureBox
    Private WithEvents btnBack As Button
    Private WithEvents btnNext As Button
    Private WithEvents btnClose As Button
    Private lblPage As Label

    Public Sub New()
        Dim pnlTop As New Panel

        picPage = New PictureBox
        btnBack = New Button
        btnNext = New Button
        btnClose = New Button
        lblPage = New Label

        Me.SuspendLayout()
        pnlTop.Dock = DockStyle.Top
        pnlTop.Height = 36
        btnBack.SetBounds(8, 6, 80, 24) : btnBack.Text = "前頁"
        btnNext.SetBounds(92, 6, 80, 24) : btnNext.Text = "次頁"
        lblPage.SetBounds(180, 10, 100, 20) : lblPage.TextAlign = ContentAlignment.MiddleCenter
        btnClose.SetBounds(288, 6, 80, 24) : btnClose.Text = "閉じる"
        pnlTop.Controls.AddRange(New Control() {btnBack, btnNext, lblPage, btnClose})

        picPage.Dock = DockStyle.Fill
        picPage.SizeMode = PictureBoxSizeMode.Zoom
        picPage.BackColor = Color.Gray

        ' The fill control is added before the top panel. Docking lays out the later-added panel
        ' first, so the panel keeps its strip and the picture fills what remains.
        Me.Controls.Add(picPage)
        Me.Controls.Add(pnlTop)
        ' Esc closes the form through the close button.
        Me.CancelButton = btnClose
        Me.ClientSize = New Size(1000, 720)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.MinimizeBox = False
        Me.ResumeLayout(False)

        'A4 横
        With mdocPrint.DefaultPageSettings
            .Landscape = True
            ' PaperSize takes hundredths of an inch, so 827 by 1169 is A4 upright (8.27 by 11.69
            ' inches). The Landscape flag turns it sideways.
            .PaperSize = New PaperSize("A4", 827, 1169)
        End With
    End Sub

    Private Sub mFrmRptPrint_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mlstRows = Nothing
        Me.Text = gHeaderTitle & "（" & gstrPGMID & "）"
        mdocPrint.DocumentName = Me.Text

        ' Values 2 and 3 write the output and close the form at once. Any other value shows page 1
        ' on screen.
        Select Case gintPrintType
            Case 2
                subPrinter_Out()
                Me.Close()
            Case 3
                subPDF_Out()
                Me.Close()
            Case Else
                mintDispPage = 1
                subPage_Disp()
        End Select
    End Sub

#Region "明細・頁"
    ''' <summary>明細を作る（F8 のエラーCSVと同じ列）</summary>
    Private Sub subRows_Make()
        Dim i As Integer
        Dim strErr As String

        ' The list is created even when gudtURTZ is Nothing, so the report still has one page with
        ' headings only.
        mlstRows = New List(Of String())
        If gudtURTZ Is Nothing Then Exit Sub

        ' Index 0 is skipped. The first column prints the array index i as the line number.
        For i = 1 To gudtURTZ.Length - 1
            With gudtURTZ(i)
                If .mintERR <> 0 Then
                    ' Concatenating with "" turns Nothing into an empty string. The single leading
                    ' comma is dropped because each note in mstrErr is appended after a comma.
                    strErr = "" & .mstrErr
                    If strErr.StartsWith(",") Then strErr = strErr.Substring(1)
                    ' Error value 9 gets the first label; any other nonzero value gets the second.
                    mlstRows.Add(New String() {
                        Format(i, "#0"),
                        Format(.mintSDATE, "#0"),
                        Format(.mintTENPO, "#0"),
                        Format(.mintREGNO, "#0"),
                        Format(.mintDENP, "#0"),
                        Format(.mintGYO, "#0"),
                        Format(.mlngJAN, "#0"),
                        If(.mintERR = 9, "未処理エラー", "処理エラー"),
                        strErr})
                End If
            End With
        Next
    End Sub

    ''' <summary>頁数（明細が無くても見出しだけの１頁）</summary>
    Friend Function PageCount() As Integer
        If mlstRows Is Nothing Then subRows_Make()
        ' Ceiling division with a floor of 1: zero rows gives (0 + 29) \ 30 = 0, which Math.Max
        ' raises to 1.
        Return Math.Max(1, (mlstRows.Count + mintROW_MAX - 1) \ mintROW_MAX)
    End Function

    ''' <summary>１頁を描く（画面・プリンター・ＰＤＦ共通）</summary>
    Private Sub subPage_Draw(cvs As clsCanvas, intPage As Integer)
        ' Calling PageCount first also makes sure mlstRows is built before the loop below reads
        ' it.
        Dim intPageMax As Integer = PageCount()
        Dim strHead() As String
        Dim strText As String
        Dim dblY As Double
        Dim i As Integer

        ' Element 0 of the header data supplies the nine heading texts, one for each column.
        With gudt帳票ヘッダー項目Data(0)
            strHead = New String() {.mstrHeaderNm1, .mstrHeaderNm2, .mstrHeaderNm3, .mstrHeaderNm4,
                                    .mstrHeaderNm5, .mstrHeaderNm6, .mstrHeaderNm7, .mstrHeaderNm8, .mstrHeaderNm9}
        End With

        'タイトル・ＰＧＭＩＤ・日付・頁
        strText = "" & gHeaderTitle
        ' The title is centred in the title font: x = (842 - width) / 2, at the top margin.
        cvs.subText(strText, (mdblPAGE_W - cvs.fncWidth(strText, True)) / 2, mdblMARGIN, True)
        ' The program id is drawn 4 points below the title's top at the left margin. The date and
        ' the page number are right-aligned at x = 842 - 36 - width.
        cvs.subText(gstrPGMID, mdblMARGIN, mdblMARGIN + 4, False)
        strText = Format(Now, "yyyy/MM/dd")
        cvs.subText(strText, mdblPAGE_W - mdblMARGIN - cvs.fncWidth(strText, False), mdblMARGIN + 4, False)
        strText = intPage & " / " & intPageMax
        ' The page indicator sits 14 points below the date, showing for example "2 / 3".
        cvs.subText(strText, mdblPAGE_W - mdblMARGIN - cvs.fncWidth(strText, False), mdblMARGIN + 18, False)

        '見出し
        dblY = mdblROW_TOP - mdblROW_H - 4
        ' Rules run from margin to margin at y = 76, above the heading row, and at y = 94 (98 -
        ' 4), between the headings and the first detail row.
        cvs.subLine(mdblMARGIN, dblY - 3, mdblPAGE_W - mdblMARGIN, dblY - 3)
        subRow_Draw(cvs, strHead, dblY)
        cvs.subLine(mdblMARGIN, mdblROW_TOP - 4, mdblPAGE_W - mdblMARGIN, mdblROW_TOP - 4)

        '明細
        dblY = mdblROW_TOP
        ' Page 2 of 45 rows draws indexes 30 to Min(60, 45) - 1 = 44. When there are no rows the
        ' upper bound is -1, so nothing is drawn.
        For i = (intPage - 1) * mintROW_MAX To Math.Min(intPage * mintROW_MAX, mlstRows.Count) - 1
            subRow_Draw(cvs, mlstRows(i), dblY)
            dblY += mdblROW_H
        Next
    End Sub

    ''' <summary>１行を列に描く（列幅に収まらない文字は切る）</summary>
    Private Sub subRow_Draw(cvs As clsCanvas, strCol() As String, dblY As Double)
        Dim dblX As Double = mdblMARGIN
        Dim dblW As Double
        Dim strText As String
        Dim i As Integer

        For i = 0 To mdblColW.Length - 1
            strText = "" & strCol(i)
            ' Each column keeps 3 points of padding on both sides, so column 0 (45 wide) leaves 39
            ' points for text.
            dblW = mdblColW(i) - 6
            ' Characters are dropped from the end one at a time until the measured width fits. An
            ' over-long error text is therefore cut, not wrapped.
            Do While strText.Length > 0 AndAlso cvs.fncWidth(strText, False) > dblW
                strText = strText.Substring(0, strText.Length - 1)
            Loop
            If mblnColR(i) Then
                ' Right alignment ends the text at the padded right edge. In column 0 at x = 36, a
                ' text 10 points wide is drawn at 36 + 3 + 39 - 10 = 68.
                cvs.subText(strText, dblX + 3 + dblW - cvs.fncWidth(strText, False), dblY, False)
            Else
                cvs.subText(strText, dblX + 3, dblY, False)
            End If
            ' Columns are laid out left to right by adding up their widths.
            dblX += mdblColW(i)
        Next
    End Sub
#End Region

#Region "画面・プリンター"
    Private Sub mdocPrint_BeginPrint(sender As Object, e As PrintEventArgs) Handles mdocPrint.BeginPrint
        mintPage = 0
    End Sub

    Private Sub mdocPrint_PrintPage(sender As Object, e As PrintPageEventArgs) Handles mdocPrint.PrintPage
        mintPage += 1
        ' The print canvas switches the page unit to points. Disposing it at the end of the Using
        ' block restores the printer Graphics.
        Using cvs As New clsGdiCanvas(e.Graphics, True)
            subPage_Draw(cvs, mintPage)
        End Using
        ' Another PrintPage event follows until the page just drawn is the last one.
        e.HasMorePages = mintPage < PageCount()
    End Sub

    ''' <summary>プリンター出力（進行ダイアログなし）</summary>
    Private Sub subPrinter_Out()
        Try
            ' With no printer name given, the current printer settings are kept. A name that does
            ' not resolve to a valid printer is replaced by fresh settings, which use the default
            ' printer.
            If Not String.IsNullOrEmpty(gstrPrinterNm) Then
                mdocPrint.PrinterSettings.PrinterName = gstrPrinterNm
                '定義のプリンターが無ければ既定のプリンター
                If Not mdocPrint.PrinterSettings.IsValid Then mdocPrint.PrinterSettings = New PrinterSettings
            End If
            ' Landscape is set again after any change of printer settings above.
            mdocPrint.DefaultPageSettings.Landscape = True
            ' StandardPrintController prints without showing a status dialog.
            mdocPrint.PrintController = New StandardPrintController
            mdocPrint.Print()
        Catch ex As Exception
            ' Failures are logged, not rethrown; Load then closes the form as usual.
            gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "エラーリストを印刷できませんでした。", ex)
        End Try
    End Sub

    ''' <summary>画面：mintDispPage 頁を画像（144dpi）に描いて出す</summary>
    Private Sub subPage_Disp()
        ' The bitmap is twice the page size in points (1684 by 1190 pixels). Setting 144 dpi makes
        ' the canvas scale DpiX / 72 = 2, so one point maps to two pixels.
        Dim bmpPage As New Bitmap(CInt(mdblPAGE_W * 2), CInt(mdblPAGE_H * 2))

        bmpPage.SetResolution(144, 144)
        Using gr As Graphics = Graphics.FromImage(bmpPage)
            gr.Clear(Color.White)
            gr.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            Using cvs As New clsGdiCanvas(gr, False)
                subPage_Draw(cvs, mintDispPage)
            End Using
        End Using

        ' The previous page image is disposed before the new one replaces it.
        If picPage.Image IsNot Nothing Then picPage.Image.Dispose()
        picPage.Image = bmpPage
        lblPage.Text = mintDispPage & " / " & PageCount()
        ' The buttons are enabled only where another page exists; the click handlers check the
        ' same bounds again.
        btnBack.Enabled = mintDispPage > 1
        btnNext.Enabled = mintDispPage < PageCount()
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        If mintDispPage > 1 Then mintDispPage -= 1
        subPage_Disp()
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        If mintDispPage < PageCount() Then mintDispPage += 1
        subPage_Disp()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
#End Region

#Region "ＰＤＦ"
    ''' <summary>ＰＤＦ出力（PDFsharp）</summary>
    Private Sub subPDF_Out()
        Dim intPage As Integer
        Dim pdfPage As PdfPage

        Try
            ' A resolver is installed only when none is set, so an existing process-wide resolver
            ' is left in place.
            If GlobalFontSettings.FontResolver Is Nothing Then
                GlobalFontSettings.FontResolver = New clsFontResolver
            End If

            Using pdfDoc As New PdfDocument
                pdfDoc.Info.Title = "" & gHeaderTitle
                For intPage = 1 To PageCount()
                    pdfPage = pdfDoc.AddPage()
                    ' Each PDF page is given the landscape size in points explicitly, matching the
                    ' layout constants.
                    pdfPage.Width = XUnit.FromPoint(mdblPAGE_W)
                    pdfPage.Height = XUnit.FromPoint(mdblPAGE_H)
                    ' Each page's XGraphics is disposed before the next page is added and before
                    ' the document is saved.
                    Using xgr As XGraphics = XGraphics.FromPdfPage(pdfPage)
                        subPage_Draw(New clsPdfCanvas(xgr), intPage)
                    End Using
                Next
                ' The PDF is written to the path held in mstrCSV_Write_File_Name.
                pdfDoc.Save(gobjCommDB.mstrCSV_Write_File_Name)
            End Using
        Catch ex As Exception
            gobjCommDB.psbログ出力ERR_LOG(gstrPGMID, "エラーリストのＰＤＦを作成できませんでした。", ex)
        End Try
    End Sub

    ''' <summary>PDFsharp の書体：どの書体名も日本語の TTF（Debian の IPA ゴシック等）にする</summary>
    Private Class clsFontResolver
        Implements IFontResolver

        Private Shared ReadOnly mstrFontFile() As String = {
            "/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf",
            "/usr/share/fonts/truetype/fonts-japanese-gothic.ttf",
            "/usr/share/fonts/opentype/ipafont-gothic/ipagp.ttf",
            "/usr/share/fonts/truetype/droid/DroidSansFallbackFull.ttf",
            "/usr/share/fonts/opentype/ipafont-mincho/ipam.ttf"}
        Private Shared mbytFont() As Byte

        ''' <summary>
        ''' Every family name maps to the single face "JPGothic". The bold and italic requests are
        ''' passed on as simulation flags for that one face.
        ''' </summary>
        Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Return New FontResolverInfo("JPGothic", bold, italic)
        End Function

        ''' <summary>
        ''' The face name is ignored. The first listed file that exists is read once and cached in
        ''' the shared field. If none exists the result is Nothing.
        ''' </summary>
        Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
            If mbytFont Is Nothing Then
                For Each strFile As String In mstrFontFile
                    If File.Exists(strFile) Then
                        mbytFont = File.ReadAllBytes(strFile)
                        Exit For
                    End If
                Next
            End If
            Return mbytFont
        End Function
    End Class
#End Region

#Region "描画先（Graphics / XGraphics）"
    ''' <summary>描画先：文字（左上基準）・線・文字幅、単位はポイント</summary>
    Private MustInherit Class clsCanvas
        Implements IDisposable
        ''' <summary>
        ''' Coordinates are in points and give the top-left corner of the text.
        ''' </summary>
        Public MustOverride Sub subText(strText As String, dblX As Double, dblY As Double, blnTitle As Boolean)
        Public MustOverride Sub subLine(dblX1 As Double, dblY1 As Double, dblX2 As Double, dblY2 As Double)
        Public MustOverride Function fncWidth(strText As String, blnTitle As Boolean) As Double
        ''' <summary>
        ''' The base Dispose does nothing, so only the canvas that holds fonts and pens overrides
        ''' it. The Graphics or XGraphics itself stays owned by the caller.
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>System.Drawing（印刷・画面）：ポイントで描く。印刷は PageUnit を Point、
    ''' 画面の画像は Pixel に DPI/72 の拡大をかける（libgdiplus は画像の DrawString の位置に
    ''' PageUnit の換算をかけないため）。書体は World 単位（Point 単位は libgdiplus の印刷で
    ''' 4/3 倍になる）。</summary>
    Private Class clsGdiCanvas
        Inherits clsCanvas

        ''' <summary>
        ''' Shared, so the installed-font search runs once per process and later canvases reuse the
        ''' name.
        ''' </summary>
        Private Shared mstrFamily As String
        Private ReadOnly mgr As Graphics
        Private ReadOnly mgst As Drawing2D.GraphicsState
        Private ReadOnly mfnt As Font
        Private ReadOnly mfntTitle As Font
        Private ReadOnly mpen As New Pen(Color.Black, 0.75F)

        Public Sub New(gr As Graphics, blnPrint As Boolean)
            mgr = gr
            ' The saved state lets Dispose undo the page unit and scale changes on the caller's
            ' Graphics.
            mgst = mgr.Save()
            If blnPrint Then
                mgr.PageUnit = GraphicsUnit.Point
            Else
                mgr.PageUnit = GraphicsUnit.Pixel
                ' For the 144 dpi preview bitmap the factor is 2, so x = 842 points lands at pixel
                ' 1684, the bitmap's right edge.
                mgr.ScaleTransform(mgr.DpiX / 72.0F, mgr.DpiY / 72.0F)
            End If
            If mstrFamily Is Nothing Then mstrFamily = fncFamily()
            ' World units make the font size follow the page coordinates, so 9 means 9 points for
            ' both the printer and the preview.
            mfnt = New Font(mstrFamily, CSng(mdblFONT_SIZE), FontStyle.Regular, GraphicsUnit.World)
            mfntTitle = New Font(mstrFamily, CSng(mdblTITLE_SIZE), FontStyle.Bold, GraphicsUnit.World)
        End Sub

        '日本語の書体（無ければ既定のゴシック）
        Private Shared Function fncFamily() As String
            ' Names are tried in this order and the first installed one wins. If none is
            ' installed, the generic sans-serif family is used.
            Dim strName() As String = {"IPAGothic", "IPAゴシック", "MS Gothic", "ＭＳ ゴシック", "Droid Sans Fallback"}
            Using ifc As New System.Drawing.Text.InstalledFontCollection
                For Each strFind As String In strName
                    For Each ff As FontFamily In ifc.Families
                        If ff.Name = strFind Then Return ff.Name
                    Next
                Next
            End Using
            Return FontFamily.GenericSansSerif.Name
        End Function

        Public Overrides Sub subText(strText As String, dblX As Double, dblY As Double, blnTitle As Boolean)
            ' GenericTypographic is used both here and in fncWidth, so measured widths match the
            ' drawn text for centring, right alignment and cutting.
            mgr.DrawString(strText, If(blnTitle, mfntTitle, mfnt), Brushes.Black,
                           CSng(dblX), CSng(dblY), StringFormat.GenericTypographic)
        End Sub

        Public Overrides Sub subLine(dblX1 As Double, dblY1 As Double, dblX2 As Double, dblY2 As Double)
            mgr.DrawLine(mpen, CSng(dblX1), CSng(dblY1), CSng(dblX2), CSng(dblY2))
        End Sub

        Public Overrides Function fncWidth(strText As String, blnTitle As Boolean) As Double
            Return mgr.MeasureString(strText, If(blnTitle, mfntTitle, mfnt), PointF.Empty, StringFormat.GenericTypographic).Width
        End Function

        Public Overrides Sub Dispose()
            ' The Graphics state is restored first, then the fonts and the pen this canvas created
            ' are released.
            mgr.Restore(mgst)
            mfnt.Dispose()
            mfntTitle.Dispose()
            mpen.Dispose()
        End Sub
    End Class

    ''' <summary>PDFsharp（ポイント単位）</summary>
    Private Class clsPdfCanvas
        Inherits clsCanvas

        Private ReadOnly mxgr As XGraphics
        Private ReadOnly mxfnt As XFont
        Private ReadOnly mxfntTitle As XFont
        Private ReadOnly mxpen As New XPen(XColors.Black, 0.75)

        Public Sub New(xgr As XGraphics)
            ' Unicode encoding lets Japanese characters be written. The family name is resolved to
            ' the TTF supplied by clsFontResolver.
            Dim opt As New XPdfFontOptions(PdfFontEncoding.Unicode)
            mxgr = xgr
            mxfnt = New XFont("IPAGothic", mdblFONT_SIZE, XFontStyleEx.Regular, opt)
            mxfntTitle = New XFont("IPAGothic", mdblTITLE_SIZE, XFontStyleEx.Bold, opt)
        End Sub

        Public Overrides Sub subText(strText As String, dblX As Double, dblY As Double, blnTitle As Boolean)
            ' Empty strings are not drawn, and fncWidth returns 0 for them, so blank cells cost
            ' nothing.
            If strText = "" Then Exit Sub
            mxgr.DrawString(strText, If(blnTitle, mxfntTitle, mxfnt), XBrushes.Black, dblX, dblY, XStringFormats.TopLeft)
        End Sub

        Public Overrides Sub subLine(dblX1 As Double, dblY1 As Double, dblX2 As Double, dblY2 As Double)
            mxgr.DrawLine(mxpen, dblX1, dblY1, dblX2, dblY2)
        End Sub

        Public Overrides Function fncWidth(strText As String, blnTitle As Boolean) As Double
            If strText = "" Then Return 0
            Return mxgr.MeasureString(strText, If(blnTitle, mxfntTitle, mxfnt)).Width
        End Function
    End Class
#End Region

End Class
