' Partial Windows Forms class for a multi-page wizard, holding the designer-managed controls, a
' few state fields and a native GDI import. Numbered panels (a1_Pan to a6_Pan) sit beside
' navigation buttons, extended list views, progress bars and a background worker. The constructor
' builds the controls through InitializeComponent, and Dispose releases the designer component
' container before the base form cleans up.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form_Wizard
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' Components are released only on an explicit Dispose call (disposing True), not on
            ' the finalizer path. The container stays Nothing when no component needed one, so it
            ' is checked first.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses, and the
    ''' handlers follow the field if the control object is replaced.
    ''' </summary>
    Friend WithEvents a1_Pan As System.Windows.Forms.Panel
    Friend WithEvents FormClose As System.Windows.Forms.PictureBox
    Friend WithEvents But_fore As System.Windows.Forms.Button
    Friend WithEvents But_cancel As System.Windows.Forms.Button
    Friend WithEvents But_back As System.Windows.Forms.Button
    Friend WithEvents But_help As System.Windows.Forms.Button
    Friend WithEvents But_Fokus As System.Windows.Forms.TextBox
    Friend WithEvents Adr1 As System.Windows.Forms.Label
    Friend WithEvents Adr2 As System.Windows.Forms.Label
    Friend WithEvents Adr3 As System.Windows.Forms.Label
    Friend WithEvents Adr4 As System.Windows.Forms.Label
    Friend WithEvents Adr11 As System.Windows.Forms.Label
    Friend WithEvents Adr12 As System.Windows.Forms.Label
    Friend WithEvents Adr31 As System.Windows.Forms.Label
    Friend WithEvents a2_Pan As System.Windows.Forms.Panel
    Friend WithEvents a2_LicFalse As System.Windows.Forms.RadioButton
    Friend WithEvents a2_LicTrue As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents a3_Pan As System.Windows.Forms.Panel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents a3_LV As syrora.BIMeasy.Wizard.ListViewEmbeddedControls.ListViewEx
    Friend WithEvents a2_LV As syrora.BIMeasy.Wizard.ListViewEmbeddedControls.ListViewEx
    Friend WithEvents a1_LV As syrora.BIMeasy.Wizard.ListViewEmbeddedControls.ListViewEx
    Friend WithEvents FormHeader As System.Windows.Forms.Label
    Friend WithEvents a4_Pan As System.Windows.Forms.Panel
    Friend WithEvents a4_LV As syrora.BIMeasy.Wizard.ListViewEmbeddedControls.ListViewEx
    Friend WithEvents a2_Linie As System.Windows.Forms.PictureBox
    Friend WithEvents a4_Linie As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' A BackgroundWorker runs its DoWork handler on a thread-pool thread and raises progress and
    ''' completion events on the thread that started it. Code that touches the controls above
    ''' belongs in those events, not in DoWork.
    ''' </summary>
    Friend WithEvents FTPBackground As System.ComponentModel.BackgroundWorker
    Friend WithEvents a4_Download As System.Windows.Forms.Button
    Friend WithEvents a4_Summe As System.Windows.Forms.Label
    Friend WithEvents a5_Pan As System.Windows.Forms.Panel
    Friend WithEvents A4_PBgesamt As ProgressBarEX
    Friend WithEvents a4_PBrow As ProgressBarEX
    Friend WithEvents a3_SN_HG As System.Windows.Forms.Panel
    Friend WithEvents a5_Sub As ProgressBarEX
    Friend WithEvents a5_Main As ProgressBarEX
    Friend WithEvents A5_Kopieren As System.Windows.Forms.Button
    Friend WithEvents A5_SubLabel As System.Windows.Forms.Label
    Friend WithEvents A5_MainLabel As System.Windows.Forms.Label
    Friend WithEvents a3_SN As System.Windows.Forms.TextBox
    Friend WithEvents a6_Pan As System.Windows.Forms.Panel
    Friend WithEvents A5_error As syrora.BIMeasy.Wizard.ListViewEmbeddedControls.ListViewEx
    Friend WithEvents a6_LV As syrora.BIMeasy.Wizard.ListViewEmbeddedControls.ListViewEx
    Friend WithEvents UninstallFiles As System.Windows.Forms.ListBox
    Friend WithEvents A4_Changer As System.Windows.Forms.PictureBox
    Friend WithEvents But_Proxy As System.Windows.Forms.Button
    Friend WithEvents Adr21 As System.Windows.Forms.Label
    Friend WithEvents LabelSize As System.Windows.Forms.Label
    Friend WithEvents a3_FC_HG As System.Windows.Forms.Panel
    Friend WithEvents a3_FC As System.Windows.Forms.TextBox
    Friend WithEvents Info As System.Windows.Forms.Label
    Friend WithEvents PWDview As System.Windows.Forms.PictureBox
    Friend WithEvents TextSize As System.Windows.Forms.Label
    Friend WithEvents A5_Stoppen As System.Windows.Forms.Button
    Friend WithEvents a3_LGweb As System.Windows.Forms.Button

    ''' <summary>
    ''' This is the index passed to apiGetDeviceCaps to ask for horizontal pixels per logical inch,
    ''' matching the Win32 LOGPIXELSX value.
    ''' </summary>
    Private Const LOGPIXELSX = 88
    Dim einlesen As Boolean = True
    Dim Rahmen As Integer = 10
    ''' <summary>
    ''' TabNr starts at 1, einlesen starts True and Rahmen starts at 10.
    ''' </summary>
    Dim TabNr As Integer = 1

    Dim nStartPos As Point
    Dim nDragPos As Point
    Dim nKopf As Boolean


    ''' <summary>
    ''' The separator is read once when the form instance is created, for example "," under a German
    ''' culture and "." under en-US. A culture change made after that is not picked up.
    ''' </summary>
    Dim DezimalTrennZeichen As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
    ''' <summary>
    ''' This flag is public so code outside the form can set it. It starts False on each new form.
    ''' </summary>
    Public StopKopieren As Boolean = False

    ''' <summary>
    ''' ExactSpelling stops the marshaller from searching for A/W suffixed names, and GetDeviceCaps
    ''' has none. SetLastError lets Marshal.GetLastWin32Error report a failure, and CharSet has no
    ''' effect because no strings are passed.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="GetDeviceCaps", CharSet:=CharSet.Ansi, _
     SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function apiGetDeviceCaps(ByVal hdc As IntPtr, ByVal iIndex As Integer) As Integer
    End Function

    ''' <summary>
    ''' InitializeComponent must run before any of the WithEvents controls are used, because until
    ''' then every one of them is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
