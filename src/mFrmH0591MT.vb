' Holds the designer half of a Windows form. It declares the form's labels, text boxes and radio
' buttons, along with the form's state flags. It also keeps the settings for reading a screen
' definition from XML: a file path, a Shift_JIS encoding and an XmlSerializer. These are created
' once per instance. Dispose frees the designer's component container before the base form.
Imports clsCommDB
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports System.Xml
Imports System.Xml.Serialization


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mFrmH0591MT
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtNG_File As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtRead_File As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbnERROn As System.Windows.Forms.RadioButton
    Friend WithEvents rbnERROff As System.Windows.Forms.RadioButton
    Friend WithEvents lblヘッド As System.Windows.Forms.Label
    Friend WithEvents lbl種別 As System.Windows.Forms.Label
    Friend WithEvents lblNG_CO As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label

    Private mblnDBOpen As Boolean
    Private mstrCommand As String

    ''' <summary>
    ''' VB array bounds are inclusive, so this holds 25 flags, indexes 0 through 24.
    ''' </summary>
    Dim Fkey(24) As Boolean

    Private mblnChk_Cancel As Boolean           '取消動作の場合、True

    Private mblnERR_On As Boolean               'ERROR無し編集なしの場合、True
    Private mblnFButton_On As Boolean           'F1～F12の操作可否（True：操作可能）

    Dim mconCONTROL As New Control
    Dim mlbl処理区分 As New Label
    Dim mintBumon As Integer
    Dim mintHasu As Integer

    Public mXml画面定義 As XmlData
    ''' <summary>
    ''' The leading backslash lets this be appended straight to a folder path that has no trailing
    ''' separator.
    ''' </summary>
    Public mstr画面定義_File As String = "\INI\H0591MT_売上CSV取込.xml"
    Public mstrXml画面定義_File As String
    Public Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Bound to XmlData, so this serializer handles only documents whose root maps to that type.
    ''' </summary>
    Public serializer As New XmlSerializer(GetType(XmlData))

#Region "テーブル借"
    Private Urtzt101Rows As DataTable

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components stays Nothing when the designer created no components, and this check skips
        ' the call in that case.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs whether or not disposing is True, so the base form always gets to release its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
