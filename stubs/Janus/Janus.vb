' Stand-in for the Janus WinForms controls (not served by any registry): only the types and members
' that frmRicerca calls, doing the grid's work on WinForms' DataGridView, GroupBox and Button.
Imports System.ComponentModel

Namespace Janus.Windows.GridEX

    Public Enum BoundMode
        Bound
    End Enum
    Public Enum InheritableBoolean
        [False]
    End Enum
    Public Enum EnterKeyBehavior
        MoveToNextCell
    End Enum
    Public Enum FilterRowButtonStyle
        ConditionOperatorDropDown
    End Enum
    Public Enum FilterRowUpdateMode
        WhenValueChanges
    End Enum
    Public Enum VisualStyle
        Office2007
    End Enum
    Public Enum ConditionOperator
        Contains
    End Enum

    Public Class GridEXLayout
        Public Property LayoutString As String
    End Class

    ''' <summary>A read-only grid with whole-row selection: rows are added by code, hidden by the filter.</summary>
    Public Class GridEX
        Inherits DataGridView

        Public Event RowDoubleClick(ByVal sender As Object, ByVal e As RowActionEventArgs)

        Public ReadOnly RootTable As New GridEXTable(Me)
        Public Property AllowColumnDrag As Boolean
        Public Property AllowEdit As InheritableBoolean
        Public Property AlternatingColors As Boolean
        Public Property BoundMode As BoundMode
        Public Property ColumnAutoResize As Boolean
        ''' <summary>
        ''' The layout is only stored here and never applied, whereas Janus GridEX builds its
        ''' columns and settings from DesignTimeLayout; columns exist here only when added through
        ''' RootTable.Columns.
        ''' </summary>
        Public Property DesignTimeLayout As GridEXLayout
        Public Property DynamicFiltering As Boolean
        Public Property EnterKeyBehavior As EnterKeyBehavior
        Public Property FilterRowButtonStyle As FilterRowButtonStyle
        Public Property FilterRowUpdateMode As FilterRowUpdateMode
        Public Property GroupByBoxVisible As Boolean
        Public Property RecordNavigator As Boolean
        Public Property SettingsKey As String
        Public Property UseCompatibleTextRendering As Boolean
        Public Property VisualStyle As VisualStyle

        Public Sub New()
            [ReadOnly] = True
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            MultiSelect = False
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
        End Sub

        ''' <summary>Rows shown, those hidden by the filter left out.</summary>
        Public Shadows ReadOnly Property RowCount As Integer
            Get
                Return Rows.GetRowCount(DataGridViewElementStates.Visible)
            End Get
        End Property

        ''' <summary>Makes the nth shown row the current, selected one.</summary>
        Public WriteOnly Property Row As Integer
            Set(ByVal value As Integer)
                Dim r As DataGridViewRow = Rows.Cast(Of DataGridViewRow).Where(Function(x) x.Visible)(value)
                CurrentCell = r.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                r.Selected = True
            End Set
        End Property

        Public ReadOnly Property SelectedItems As List(Of GridEXSelectedItem)
            Get
                Return SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) New GridEXSelectedItem(r)).ToList()
            End Get
        End Property

        Public Function AddItem() As GridEXRow
            Return New GridEXRow(Rows(Rows.Add()))
        End Function

        Public Sub ClearItems()
            Rows.Clear()
        End Sub

        Protected Overrides Sub OnCellDoubleClick(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellDoubleClick(e)
            If e.RowIndex >= 0 Then RaiseEvent RowDoubleClick(Me, New RowActionEventArgs With {.Row = New GridEXRow(Rows(e.RowIndex))})
        End Sub

    End Class

    Public Class GridEXTable

        Private ReadOnly Grid As GridEX
        Public ReadOnly Columns As GridEXColumnCollection
        Public Property HeaderLines As Integer

        Friend Sub New(ByVal g As GridEX)
            Grid = g
            Columns = New GridEXColumnCollection With {.Grid = g}
        End Sub

        ''' <summary>Shows only the rows whose value in the condition's column contains its text, then selects the first shown.</summary>
        Public WriteOnly Property FilterCondition As GridEXFilterCondition
            Set(ByVal value As GridEXFilterCondition)
                Grid.CurrentCell = Nothing
                For Each r As DataGridViewRow In Grid.Rows
                    r.Visible = CStr(r.Cells(value.Column.Index).Value).IndexOf(value.Value, StringComparison.OrdinalIgnoreCase) >= 0
                Next
                If Grid.RowCount > 0 Then Grid.Row = 0
            End Set
        End Property

    End Class

    Public Class GridEXColumnCollection

        Friend Grid As GridEX

        ''' <summary>Adds a column keyed and headed by Key.</summary>
        Public Sub Add(ByVal Key As String)
            Grid.Columns.Add(Key, Key)
        End Sub

        Default Public ReadOnly Property Item(ByVal Key As String) As DataGridViewColumn
            Get
                Return Grid.Columns(Key)
            End Get
        End Property

        Public Sub Clear()
            Grid.Columns.Clear()
        End Sub

    End Class

    Public Class GridEXFilterCondition

        Public ReadOnly Column As DataGridViewColumn
        Public ReadOnly Value As String

        ''' <summary>
        ''' The operator argument is dropped, so every condition acts as a case-insensitive
        ''' substring match; in Janus the ConditionOperator chooses the comparison, such as equality
        ''' or contains.
        ''' </summary>
        Public Sub New(ByVal Column As DataGridViewColumn, ByVal ConditionOperator As ConditionOperator, ByVal Value As String)
            Me.Column = Column
            Me.Value = Value
        End Sub

    End Class

    Public Class GridEXRow

        Public ReadOnly Cells As DataGridViewCellCollection

        Friend Sub New(ByVal r As DataGridViewRow)
            Cells = r.Cells
        End Sub

        ''' <summary>
        ''' This stub's BeginEdit and EndEdit do nothing, unlike Janus, where they open and commit
        ''' an edit on the row; here cell values written through Cells take effect at once.
        ''' </summary>
        Public Sub BeginEdit()
        End Sub

        Public Sub EndEdit()
        End Sub

    End Class

    Public Class GridEXSelectedItem

        Private ReadOnly Riga As DataGridViewRow

        Friend Sub New(ByVal r As DataGridViewRow)
            Riga = r
        End Sub

        Public Function GetRow() As GridEXRow
            Return New GridEXRow(Riga)
        End Function

    End Class

    Public Class RowActionEventArgs
        Inherits EventArgs
        Public Row As GridEXRow
    End Class

End Namespace

Namespace Janus.Windows.UI
    Public Enum VisualStyle
        Office2007
    End Enum
End Namespace

Namespace Janus.Windows.UI.Dock
    Public Enum PanelVisualStyle
        Office2003
    End Enum
End Namespace

Namespace Janus.Windows.EditControls

    Public Class UIGroupBox
        Inherits GroupBox
        Implements ISupportInitialize

        Public Property VisualStyle As Janus.Windows.UI.Dock.PanelVisualStyle

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

    Public Class UIButton
        Inherits Button
        Public Property VisualStyle As Janus.Windows.UI.VisualStyle
    End Class

End Namespace
