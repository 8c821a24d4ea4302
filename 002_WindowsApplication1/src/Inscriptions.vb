' Declares a Windows form's menu, dialog and tooltip controls plus public arrays that other code
' can read or fill. It builds the form through InitializeComponent and releases its component
' container on disposal.
Imports GemBox
Imports GemBox.Spreadsheet
Imports System.Drawing.Printing
Imports Bytescout.XLS


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Inscriptions
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents SaveFileDialog4 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SaveFileDialog5 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RechercherremplacerSurUneColonneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColonneClassesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColonneCatégoriesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColonneClubsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnnulationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnnulerDernièreOpérationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents TravailSurLaLettreDeNationalitéToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Declared without sizes, so it stays Nothing until a two-dimensional array is assigned to it.
    ''' </summary>
    Public import(,) As String
    Public modifligne As Integer
    ''' <summary>
    ''' The upper bound of 250 gives 251 entries, indices 0 to 250.
    ''' </summary>
    Public tricatego(250) As String
    ''' <summary>
    ''' Created when the form is constructed, before the constructor body runs; WithEvents lets
    ''' Handles clauses attach to this grid's events.
    ''' </summary>
    Private WithEvents MyDataGridView As New DataGridView
    Public categorieaafficher As String
    Private classeaafficher As String
    ''' <summary>
    ''' Upper bounds 250 and 2 give a grid of 251 rows by 3 columns.
    ''' </summary>
    Public listtoutescategories(250, 2) As String
    Private importmax As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False, the call comes from the finalizer, where managed objects must
        ' not be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs after the container is released so the base form can free its own handle and child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub
End Class
