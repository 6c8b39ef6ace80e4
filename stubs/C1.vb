' Stand-in for ComponentOne's controls: the grid on DataGridView, indexed as C1FlexGrid (row 0 is
' the fixed header row, column 0 the row headers), and plain containers for sizer and status bar.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid
    Public Enum TreeStyleFlags
        None
    End Enum

    Public Class C1FlexGrid
        Inherits DataGridView

        Public Shadows Rows As New RowCollection With {.grid = Me}
        ''' <summary>
        ''' This only stores the values; C1FlexGrid draws an outline tree from them.
        ''' </summary>
        Public Tree As New GridTree

        Public Sub New()
            AllowUserToAddRows = False
            [ReadOnly] = True
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End Sub

        Public Shadows Property Item(ByVal row As Integer, ByVal col As Integer) As Object
            Get
                Return MyBase.Rows(row - 1).Cells(col - 1).Value
            End Get
            Set(ByVal value As Object)
                MyBase.Rows(row - 1).Cells(col - 1).Value = value
            End Set
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return CurrentCellAddress.Y + 1
            End Get
        End Property
    End Class

    Public Class RowCollection
        Friend grid As DataGridView

        Public Property Count As Integer
            Get
                Return grid.RowCount + 1
            End Get
            Set(ByVal value As Integer)
                grid.RowCount = value - 1
            End Set
        End Property

        Public WriteOnly Property DefaultSize As Integer
            Set(ByVal value As Integer)
                grid.RowTemplate.Height = value
            End Set
        End Property
    End Class

    Public Class GridTree
        Public Column As Integer, Style As TreeStyleFlags
    End Class
End Namespace

Namespace C1.Win.C1Sizer
    ''' <summary>
    ''' This is a plain Panel, so children keep their own Location, whereas C1Sizer arranges them on
    ''' its grid.
    ''' </summary>
    Public Class C1Sizer
        Inherits Panel
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace C1.Win.C1Ribbon
    Public Class C1StatusBar
        Inherits C1.Win.C1Sizer.C1Sizer
    End Class
End Namespace
