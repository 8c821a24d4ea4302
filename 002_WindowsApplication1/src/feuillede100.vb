' Declares the designer-managed part of a Windows Forms window: a DataGridView, labels, buttons,
' radio buttons, a check box, group boxes, two context menus and a menu strip with separators and
' a toolbar-style button. It also holds the form's own state: a public counter, a two-dimensional
' string table, a search position, and a list of searched items paired with a fixed palette of
' highlight colours. The constructor builds the controls through InitializeComponent, and Dispose
' releases the component container before handing off to the base form. Option Compare Text makes
' string comparisons in this source file case-insensitive.
Option Compare Text

Imports System.Drawing.Printing


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class feuillede100
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control field is declared WithEvents, so Handles clauses can bind to it; assigning a
    ''' new instance to a field moves those subscriptions to the new object.
    ''' </summary>
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents InséreraudessusToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SupprimerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AudessusduNToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AudessousduNToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChercherToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemplacerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LenuméroséléctionnéToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CenumérodanstoutelamancheToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CenumérodanstoutelacourseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ChercherToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents AnnulationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnnulerDernièreOpérationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FichierTXTToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FichierTXTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopierDansLePressePapierToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSBenregistrer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExporterVerExcelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VersFichierOpenOfficeCalcToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CollerUneColonneDepuisUncopierSousUneApplicationWindowsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSMretour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisqualifierToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CeCharPourCetteMancheToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CeCharPourTouteLesManchesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents StopperLaRechercheToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' This is Public while the fields below are private by default, so code outside this form can
    ''' read or set it.
    ''' </summary>
    Public nbCompte As Integer

    ''' <summary>
    ''' Declared without bounds, the array is Nothing until a ReDim or an assignment gives it a
    ''' size, so indexing it earlier throws NullReferenceException.
    ''' </summary>
    Dim listeFeuille100(,) As String

    Dim CherchePlace As String
    ''' <summary>
    ''' Integer fields start at 0, so the position reads as 0,0 until code assigns it.
    ''' </summary>
    Dim Xposition As Integer
    Dim Yposition As Integer

    ''' <summary>
    ''' Created by its initializer, so it is never Nothing unless reassigned. Items are stored as
    ''' Object and must be cast when read back.
    ''' </summary>
    Dim VoilesRecherchées As New ArrayList
    ''' <summary>
    ''' Five entries with indices 0 to 4; any index outside that range throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Dim CouleursVoilesRecherchées() As Color = {Color.Gold, Color.SpringGreen, Color.Cyan, Color.LightCoral, Color.Silver}

    ''' <summary>
    ''' Field initializers such as the list and colour array run before this body, so they already
    ''' exist when InitializeComponent builds the controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from finalization, where managed objects must not
        ' be touched. The Nothing check covers a form whose designer created no container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call always runs, so the form's handle and child controls are released even
        ' when components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

End Class
