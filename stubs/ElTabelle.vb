' Stand-in for GrapeCity.Win.ElTabelle (a third-party grid): a small MultiRowSheet on
' DataGridView whose columns come from a TemplateData, with the members MT1284 calls.
Imports System.ComponentModel
Imports System.Globalization

Namespace GrapeCity.Win.ElTabelle

    Public Enum DirectionMode
        None
        Vertical
        Horizontal
        Both
    End Enum

    Public Enum EditType
        Insert
        Overwrite
    End Enum

    Public Enum MViewMode
        MSheet
        [MRow]
    End Enum

    Public Enum MKeyAction
        NextCell
    End Enum

    ''' <summary>The cells of one row: "KEY:caption:width" items separated by ";".</summary>
    <TypeConverter(GetType(TemplateDataConverter))>
    Public Class TemplateData
        Public ReadOnly Property Text As String

        Public Sub New(ByVal strText As String)
            Text = strText
        End Sub
    End Class

    Public Class TemplateDataConverter
        Inherits TypeConverter

        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            Return New TemplateData(CStr(value))
        End Function
    End Class

    Public Class SheetHeaders
        Public AllowResize As DirectionMode
        Public MaxMHeaders As Integer
        Public MaxMFooters As Integer
    End Class

    Public Class MultiRowSheet
        Inherits DataGridView

        Public ReadOnly Property ColumnHeaders As New SheetHeaders
        Public ReadOnly Property RowHeaders As New SheetHeaders
        Public ReadOnly Property RowFooters As New SheetHeaders
        Public ReadOnly Property Shortcuts As New Dictionary(Of Keys, Integer())
        Public Property EditType As EditType
        Public Property ExitOnArrows As Boolean
        Public Property ViewMode As MViewMode
        Private mtpl As TemplateData
        Private mcolPattern() As Color = {Color.White, Color.White}
        Private mblnAlternate As Boolean

        Public Sub New()
            AllowUserToAddRows = False
            RowHeadersVisible = False
            SelectionMode = DataGridViewSelectionMode.CellSelect
        End Sub

        Public Property Data As TemplateData
            Get
                Return mtpl
            End Get
            Set(ByVal value As TemplateData)
                mtpl = value
                Columns.Clear()
                For Each strCell As String In value.Text.Split(";"c)
                    Dim strPart() As String = strCell.Split(":"c)
                    Columns.Add(strPart(0), strPart(1))
                    Columns(strPart(0)).Width = CInt(strPart(2))
                    Columns(strPart(0)).SortMode = DataGridViewColumnSortMode.NotSortable
                Next
            End Set
        End Property

        Public Property AllowUserToAddMRows As Boolean
            Get
                Return AllowUserToAddRows
            End Get
            Set(ByVal value As Boolean)
                AllowUserToAddRows = value
            End Set
        End Property

        Public Property AlternateMRowColor As Boolean
            Get
                Return mblnAlternate
            End Get
            Set(ByVal value As Boolean)
                mblnAlternate = value
                subColor()
            End Set
        End Property

        Public Property MRowColorPattern As Color()
            Get
                Return mcolPattern
            End Get
            Set(ByVal value As Color())
                mcolPattern = value
                subColor()
            End Set
        End Property

        Private Sub subColor()
            RowsDefaultCellStyle.BackColor = mcolPattern(0)
            AlternatingRowsDefaultCellStyle.BackColor = If(mblnAlternate, mcolPattern(1), mcolPattern(0))
        End Sub

        ''' <summary>Number of rows; setting it adds rows at the end or drops them from there.</summary>
        Public Property MaxMRows As Integer
            Get
                Return Rows.Count
            End Get
            Set(ByVal value As Integer)
                While Rows.Count > value
                    Rows.RemoveAt(Rows.Count - 1)
                End While
                If value > Rows.Count Then Rows.Add(value - Rows.Count)
            End Set
        End Property

        Default Public Overloads ReadOnly Property Item(ByVal intRow As Integer, ByVal strKey As String) As DataGridViewCell
            Get
                Return Rows(intRow).Cells(strKey)
            End Get
        End Property

        ''' <summary>The row of the current cell, -1 with none.</summary>
        Public Property ActiveMRowIndex As Integer
            Get
                Return If(CurrentCell Is Nothing, -1, CurrentCell.RowIndex)
            End Get
            Set(ByVal value As Integer)
                CurrentCell = Rows(value).Cells(If(ActiveCellKey, Columns(0).Name))
            End Set
        End Property

        Private mstrActiveKey As String

        Public Property ActiveCellKey As String
            Get
                Return If(CurrentCell Is Nothing, mstrActiveKey, CurrentCell.OwningColumn.Name)
            End Get
            Set(ByVal value As String)
                mstrActiveKey = value
                If CurrentCell IsNot Nothing Then CurrentCell = Rows(CurrentCell.RowIndex).Cells(value)
            End Set
        End Property

        Public Sub RemoveMRow(ByVal intRow As Integer, ByVal blnKeep As Boolean)
            Rows.RemoveAt(intRow)
        End Sub

        Public Sub KeyAction(ByVal action As MKeyAction)
            If CurrentCell Is Nothing Then Return
            Dim intCol As Integer = CurrentCell.ColumnIndex + 1
            Dim intRow As Integer = CurrentCell.RowIndex
            If intCol >= Columns.Count Then
                intCol = 0
                intRow = Math.Min(intRow + 1, Rows.Count - 1)
            End If
            CurrentCell = Rows(intRow).Cells(intCol)
        End Sub

        ''' <summary>Empties every cell; the rows stay.</summary>
        Public Sub Clear()
            For Each dgr As DataGridViewRow In Rows
                For Each dgc As DataGridViewCell In dgr.Cells
                    dgc.Value = Nothing
                Next
            Next
        End Sub

        Public Sub BeginUpdate()
            SuspendLayout()
        End Sub

        Public Sub EndUpdate()
            ResumeLayout()
        End Sub
    End Class

End Namespace
