' Designer-generated part of the TSAusgabe user control. It declares the control's child controls
' and the per-instance state held by the rest of the class: the data source, a document, a room
' view, page counters, ID arrays with matching SQL-fragment strings, a plug-in manager and several
' security policies. It also disposes the designer component container when the control is
' disposed.
Imports System.Data
Imports System.Drawing.Printing
Imports TORTERIO.XMLStructure.Dokumente
Imports TORTERIO.Globals
Imports TORTERIO.XMLStructure.Olli
Imports TORTERIO.XMLStructure.dbtables

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TSAusgabe
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base class disposal still runs if disposing the component
        ' container throws.
        Try
            ' The component container is disposed only on an explicit Dispose call (disposing
            ' True), and only if the designer ever created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in the class bind to this combo box's events.
    ''' </summary>
    Friend WithEvents cbNorm As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label

    ''' <summary>
    ''' Die angemeldete TORTERIODatasource
    ''' </summary>
    Private m_datasource As TORTERIO.XMLStructure.TORTERIODataSource

    Private m_Doc As SerienDruckDokument
    Private m_dvRaum As DataView
    Private m_PageCount As Integer
    Private m_Pages As Integer
    Private m_ObjIds() As String
    Private m_FloorIds() As String
    Private m_ObjIdsSQLIn As String
    Private m_FloorIdsSQLIn As String
    Private m_LiegId As String
    Private m_SelectedElementsSQLIn As String

    Private m_PluginManager As TORTERIO.PlugInLib.PlugInManager
    Private m_GVersions As System.Collections.Specialized.StringDictionary
    Private m_SecPolicy As DRARALIOSecurityPolicy
    Private m_SecPolicyBelegung As DRARALIOSecurityPolicy
    Private m_SecPolicyBelegungBest As DRARALIOSecurityPolicy
    Private m_SecPolicyBelegungPlan As DRARALIOSecurityPolicy
    Private m_SecPolicyExtern As DRARALIOSecurityPolicy

    ''' <summary>
    ''' The names are Public Const, so other code can use them without an instance of the control.
    ''' </summary>
    Public Const ProvidedNameBelegung As String = "Belegungsmanagement"
    Public Const ProvNameBelegungBestand As String = "Belegungsmanagement_Bestand"
    Public Const ProvNameBelegungPlanung As String = "Belegungsmanagement_Planung"
    Public Const ProvNameExtern As String = "Tuerschilder_Extern"

    Private m_SchemaEditForm As FSelectRoom

End Class
