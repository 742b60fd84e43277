Imports System.IO
Imports LorroZo.Databases.GLDSYS

Namespace Global.LorroZo.GUI.Controls

    ''' <summary>
    ''' The suite's grid: a DataGridView with cell access by column and row index, its fonts, and
    ''' Grid Output, which saves the visible columns and the rows to a file.
    ''' </summary>
    Public Class TELTANORGridNET
        Inherits DataGridView

        ''' <summary>
        ''' ColumnType starts at Default, the enum's only member.
        ''' </summary>
        Public Enum GridColumnType
            [Default]
        End Enum

        ''' <summary>
        ''' The fonts as the caller gave them, apart from the cell styles, which may hold bold
        ''' copies; the getters return these and not the styles' fonts.
        ''' </summary>
        Private _gridFont As Font
        Private _headerFont As Font

        Public Property ColumnType As GridColumnType
        Public Property FileSaveLocation As String = ""
        Public Property GlobalGLDSYSDistrict As DISTRICT
        Public Property AutoTabInReadOnlyCell As Boolean
        Public Property ChangeCellOnRightClick As Boolean
        Public Property GrowingCombo As Boolean
        Public Property SmartCombo As Boolean
        Public Property InterceptTabs As Boolean
        Public Property ProcessBackTabKeyPressed As Boolean
        Public Property JustCalculateNoOfPages As Boolean
        Public Property Persistence As Boolean
        Public Property PresetNewAccountClassColumnWithWildCards As Boolean
        Public Property ImportAllowFixedLengthFile As Boolean
        Public Property ImportAppendData As Boolean
        Public Property ImportBypassRowsWithDuplicateData As Boolean
        Public Property ImportColumns As Integer
        Public Property ImportFileLocation As String
        Public Property ImportFixedLengthFileFilter As String
        Public Property ImportFixedLengthFileFilterCol As Integer
        Public Property ImportMaximumRows As Integer
        Public Property ImportProcessEveryAcctLine As Boolean
        Public Property ImportRemoveHeader As Boolean
        Public Property ImportReturnFixedLengthFileRow As Boolean
        Public Property GridBold As Boolean
        Public Property HeaderBold As Boolean

        Public Property AllowAddNew As Boolean
            Get
                ' AllowAddNew is another name for AllowUserToAddRows; when it is True the grid
                ' shows a blank new row, which OutputGrid skips.
                Return AllowUserToAddRows
            End Get
            Set(ByVal value As Boolean)
                AllowUserToAddRows = value
            End Set
        End Property

        Public Property Editable As Boolean
            Get
                ' Editable is the inverse of ReadOnly, so setting either one changes the other.
                Return Not [ReadOnly]
            End Get
            Set(ByVal value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

        Public Property GridFont As Font
            Get
                Return _gridFont
            End Get
            Set(ByVal value As Font)
                ' GridBold is read only at this moment, so set it before GridFont; turning it on
                ' later leaves the cells plain until GridFont is set again.
                _gridFont = value
                DefaultCellStyle.Font = If(GridBold, New Font(value, FontStyle.Bold), value)
            End Set
        End Property

        Public Property HeaderFont As Font
            Get
                Return _headerFont
            End Get
            Set(ByVal value As Font)
                ' HeaderBold works the same way and takes effect only when HeaderFont is next set.
                _headerFont = value
                ColumnHeadersDefaultCellStyle.Font = If(HeaderBold, New Font(value, FontStyle.Bold), value)
            End Set
        End Property

        Public Property RowHeight As Integer
            Get
                ' RowTemplate shapes rows added from now on; rows already in the grid keep their
                ' height.
                Return RowTemplate.Height
            End Get
            Set(ByVal value As Integer)
                RowTemplate.Height = value
            End Set
        End Property

        Public Property WordWrap As Boolean
            Get
                ' Only True counts; NotSet and False both read as False.
                Return DefaultCellStyle.WrapMode = DataGridViewTriState.True
            End Get
            Set(ByVal value As Boolean)
                DefaultCellStyle.WrapMode = If(value, DataGridViewTriState.True, DataGridViewTriState.False)
            End Set
        End Property

        Public Function GetCellValue(ByVal col As Integer, ByVal row As Integer) As Object
            ' Arguments go column first, then row, the reverse of Rows(row).Cells(col); an index
            ' out of range throws ArgumentOutOfRangeException.
            Return Rows(row).Cells(col).Value
        End Function

        Public Sub SetCellValue(ByVal col As Integer, ByVal row As Integer, ByVal value As Object)
            Rows(row).Cells(col).Value = value
        End Sub

        ''' <summary>
        ''' The index of the current row, -1 when there is none.
        ''' </summary>
        Public Function GetCurrentRow() As Integer
            ' CurrentCell is Nothing when the grid has no rows or no cell is selected.
            If CurrentCell Is Nothing Then Return -1
            Return CurrentCell.RowIndex
        End Function

        Protected Overrides Sub OnCellMouseDown(ByVal e As DataGridViewCellMouseEventArgs)
            ' A right-click moves the current cell only over a data cell; header clicks carry an
            ' index of -1 and are left alone.
            If ChangeCellOnRightClick AndAlso e.Button = MouseButtons.Right AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
                CurrentCell = Rows(e.RowIndex).Cells(e.ColumnIndex)
            End If
            ' The base call comes after the move, so CellMouseDown handlers already see the
            ' clicked cell as current.
            MyBase.OnCellMouseDown(e)
        End Sub

        ''' <summary>
        ''' Saves the visible columns, in their shown order, under their headers, and every row, as
        ''' tab-separated text in FileSaveLocation, and tells the user the file's name.
        ''' </summary>
        Public Function OutputGrid() As String
            ' Ordering by DisplayIndex makes the file follow the on-screen order after the user
            ' drags columns.
            Dim shown = Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
            ' The path is plain concatenation, so FileSaveLocation needs its own trailing
            ' separator: "Out\" and Name "grdFiles" give Out\grdFiles_ plus the time as
            ' yyyyMMdd_HHmmss plus ".txt". An empty FileSaveLocation saves into the current
            ' directory.
            Dim fileName As String = FileSaveLocation & Name & "_" & Now.ToString("yyyyMMdd_HHmmss") & ".txt"
            Try
                ' False overwrites a file of the same name instead of appending.
                Using sw As New StreamWriter(fileName, False)
                    sw.WriteLine(String.Join(vbTab, shown.Select(Function(c) c.HeaderText)))
                    For Each row As DataGridViewRow In Rows
                        If row.IsNewRow Then Continue For
                        ' Cells are read by c.Index, the column's own index, because shown is in
                        ' display order; FormattedValue writes the text as the grid shows it.
                        sw.WriteLine(String.Join(vbTab, shown.Select(Function(c) Convert.ToString(row.Cells(c.Index).FormattedValue))))
                    Next
                End Using
            Catch ex As Exception
                MsgBox("The grid could not be saved: " & ex.Message, MsgBoxStyle.Exclamation, "Grid Output")
                ' An empty string tells the caller nothing was saved; the user has already seen
                ' why.
                Return ""
            End Try
            ' The message comes after the Using block, so the file is closed and complete before
            ' the user is told.
            MsgBox("The grid was saved to " & fileName, MsgBoxStyle.Information, "Grid Output")
            Return fileName
        End Function

    End Class

End Namespace
