' Declares the settings form as a Windows Forms Form whose controls are all held as Friend
' WithEvents fields: text boxes, check boxes, radio buttons, group boxes, labels, tab pages, a
' tree view, a track bar, a button pair, and a context menu with one menu item. A
' GsmLink.GsmDevice is held the same way, so its events can be bound alongside the controls'
' events. The constructor first builds the base Form and then calls InitializeComponent, so that
' work happens before New returns. A private TreeNode reference and a components container
' complete the state shared across the partial class.
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Timers
Partial Public Class SettingsFrm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Friend access lets any code in the same assembly reach these controls directly. WithEvents
    ''' means that assigning a new object to a field detaches Handles-clause handlers from the old
    ''' object and attaches them to the new one, so replacing a control keeps its wiring.
    ''' </summary>
    Friend WithEvents CheckCPUValue As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton24 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton25 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton26 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton29 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton28 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton27 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton30 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckCPUTime As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckCPUEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents CheckServiceEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents CheckEventEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents CheckDiskEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents Reload As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton31 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton17 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton18 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton19 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton22 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton21 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton20 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton23 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckServiceTime As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton32 As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents OKbutton As System.Windows.Forms.Button
    Friend WithEvents CheckDiskValue As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents RadioButton33 As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    ''' <summary>
    ''' Unlike the fields around it, this is not a Windows Forms control but a GsmLink.GsmDevice;
    ''' being WithEvents, its events can be handled with Handles clauses like any control's, and it
    ''' is Nothing until assigned.
    ''' </summary>
    Friend WithEvents device As GsmLink.GsmDevice
    ''' <summary>
    ''' Uses the older ContextMenu type rather than ContextMenuStrip, which matches the MenuItem
    ''' type of mnuItem1; changing one to the newer menu API means changing the other too.
    ''' </summary>
    Friend WithEvents cntMenuEvent As System.Windows.Forms.ContextMenu
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckMemoryEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents CheckMemoryTime As System.Windows.Forms.TextBox
    Friend WithEvents mnuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents CheckMemoryValue As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton34 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton42 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton35 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton37 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton38 As System.Windows.Forms.RadioButton
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents RadioButton39 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Not WithEvents, so it raises no bound handlers; it keeps a single TreeNode reference and
    ''' stays Nothing until some code assigns it.
    ''' </summary>
    Private rClickedNode As System.Windows.Forms.TreeNode

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' MyBase.New must run first so the Form exists before InitializeComponent works on it;
    ''' swapping the order would touch an unconstructed base.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Private and not WithEvents; it stays Nothing unless assigned, so any code that uses it must
    ''' allow for Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#End Region

End Class
