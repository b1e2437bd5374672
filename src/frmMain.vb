Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control below is declared Friend WithEvents. Any method in this class can handle its
    ''' events with a Handles clause, and code elsewhere in the same assembly can reach it.
    ''' Assigning a new instance to one of these fields moves those handlers onto the new object,
    ''' and setting the field to Nothing detaches them.
    ''' </summary>
    Friend WithEvents txtSrcData As System.Windows.Forms.TextBox
    Friend WithEvents btnSrcBrowse As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDestDatabase As System.Windows.Forms.TextBox
    Friend WithEvents cboDepartments As System.Windows.Forms.ComboBox
    Friend WithEvents txtDestSql As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnConvert As System.Windows.Forms.Button
    ''' <summary>
    ''' dlgFolder and dlgFile are components, not visible controls. A FolderBrowserDialog reports
    ''' its choice through SelectedPath and an OpenFileDialog through FileName, and each choice is
    ''' meaningful only when ShowDialog has returned OK, so a caller reading them needs to check
    ''' that result first.
    ''' </summary>
    Friend WithEvents dlgFolder As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents txtSrcImages As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnImageBrowse As System.Windows.Forms.Button
    Friend WithEvents chkSearch As System.Windows.Forms.CheckBox
    Friend WithEvents gbImageOptions As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio buttons exclude one another only within the same parent container. Whether radMove,
    ''' radCopySkip and radCopy can be checked together therefore depends on where they are placed,
    ''' not on these declarations.
    ''' </summary>
    Friend WithEvents radMove As System.Windows.Forms.RadioButton
    Friend WithEvents radCopySkip As System.Windows.Forms.RadioButton
    Friend WithEvents radCopy As System.Windows.Forms.RadioButton
    Friend WithEvents txtStartDoc As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSrcServer As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveServerSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReportsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConnectionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckSourceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckDestinationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewConversionLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtSrcFiles As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    ''' <summary>
    ''' The items ending in 1 are separate objects from their namesakes without the suffix, and each
    ''' raises its own Click event. A Handles clause that names one of them does not run when the
    ''' other is clicked, so a change to menu behavior has to look at both sets.
    ''' </summary>
    Friend WithEvents FileToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveServerSettingsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BalancingReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConnectionsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckSourceToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckDestinationToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LogToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewConversionLogToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dlgFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnFile As System.Windows.Forms.Button
    Friend WithEvents txtDataFile As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents DocCountReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtSharedServer As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents MarriageLicenseReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TitlesReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CheckSharedConnectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Controls on a TabPage that is not selected still exist and keep their values. Reading a text
    ''' box or check box on another tab therefore gives its current value whichever tab is showing.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnLog As System.Windows.Forms.Button
    Friend WithEvents txtLogFolder As System.Windows.Forms.TextBox
    Friend WithEvents txtProjectCounty As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents miDocsWithoutImages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UnitTestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParseAddressToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBoxCancel As System.Windows.Forms.CheckBox
    Friend WithEvents gbDataMode As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' radUpdateDocs and radAddDocs, like radTxt and radDb, can be checked together or both left
    ''' unchecked unless their container groups them. Code that branches on one of them should not
    ''' assume the other holds the opposite value.
    ''' </summary>
    Friend WithEvents radUpdateDocs As System.Windows.Forms.RadioButton
    Friend WithEvents radAddDocs As System.Windows.Forms.RadioButton
    Friend WithEvents gbProvider As System.Windows.Forms.GroupBox
    Friend WithEvents radTxt As System.Windows.Forms.RadioButton
    Friend WithEvents radDb As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' For cboDepartments, cboInstruments and cboDeptImageList, SelectedItem is Nothing and
    ''' SelectedIndex is -1 until an item is chosen or set in code. Any reader of these combo boxes
    ''' has to allow for that empty case before using the value.
    ''' </summary>
    Friend WithEvents cboInstruments As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkDocs As System.Windows.Forms.CheckBox
    Friend WithEvents chkNames As System.Windows.Forms.CheckBox
    Friend WithEvents chkLegal As System.Windows.Forms.CheckBox
    Friend WithEvents chkDeath As System.Windows.Forms.CheckBox
    Friend WithEvents chkBirth As System.Windows.Forms.CheckBox
    Friend WithEvents grpAreas As System.Windows.Forms.GroupBox
    Friend WithEvents chkCust As System.Windows.Forms.CheckBox
    Friend WithEvents chkSubdiv As System.Windows.Forms.CheckBox
    Friend WithEvents chkInst As System.Windows.Forms.CheckBox
    Friend WithEvents chkML As System.Windows.Forms.CheckBox
    Friend WithEvents chkImages As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtImageSource As System.Windows.Forms.TextBox
    Friend WithEvents txtSrcImageServer As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cboDeptImageList As System.Windows.Forms.ComboBox
    Friend WithEvents chkBrands As System.Windows.Forms.CheckBox
    Friend WithEvents chkDataTable As System.Windows.Forms.CheckBox
    Friend WithEvents btnDestImage As System.Windows.Forms.Button
    Friend WithEvents txtDestImages As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents chkSplitImages As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents chkConvMilitary As System.Windows.Forms.CheckBox
    Friend WithEvents chkBirthDeath As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this constructor when Just My Code is on.
    ''' The control fields above stay Nothing until InitializeComponent returns, so anything that
    ''' uses them must run after this call.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form is always disposed, even if disposing the
        ' component container throws. Without it, an exception here would leave the window handle
        ' and child controls undisposed.
        Try
            ' disposing is False when this runs from the finalizer, and other managed objects must
            ' not be touched then. components is still Nothing if the container was never created,
            ' so this test guards both cases.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form.Dispose releases the window handle and disposes the controls in its
            ' Controls collection. This call is therefore what frees the text boxes, buttons and
            ' group boxes declared above.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
