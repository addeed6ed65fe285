' Stand-in for the CAD system's automation library (SolidEdgeDraft namespace): a drawing kept in
' memory as its sheet's text boxes, its tables and its links to model files.
Imports SolidEdgeFramework
Imports SolidEdgeFrameworkSupport

Namespace SolidEdgeDraft

    Public Enum TitlePosition
        seTitlePositionCenter = 1
    End Enum

    Public Class DraftDocument
        Inherits SolidEdgeDocument

        Friend Sub New(app As SolidEdgeFramework.Application, template As String)
            MyBase.New(app, template)
            ModelLinks = New ModelLinks With {.App = app}
        End Sub

        Friend Overrides ReadOnly Property Extension As String
            Get
                Return ".dft"
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As New Sheet
        Public ReadOnly Property Tables As New Tables

        ''' <summary>The model files the drawing shows; ModelLinks.Add(file) links one.</summary>
        Public ReadOnly Property ModelLinks As ModelLinks

        Friend Overrides Sub Describe(lines As List(Of String))
            For i As Integer = 1 To ModelLinks.Count
                lines.Add("ModelLink " & i & " file=" & Listing.Q(ModelLinks.Item(i).FileName))
            Next
            lines.Add("Sheet " & Listing.Q(ActiveSheet.Name))
            For i As Integer = 1 To ActiveSheet.TextBoxes.Count
                Dim t As TextBox = ActiveSheet.TextBoxes.Item(i)
                lines.Add("TextBox " & i & " " & Listing.P(t.Corners(0), t.Corners(1), t.Corners(2)) & " - " & Listing.P(t.Corners(3), t.Corners(4), t.Corners(5)) &
                          " border=" & t.BorderType.ToString() & " offset=" & Listing.F(t.BorderOffset))
                For Each s In Split(Replace(t.Text, vbCrLf, vbCr), vbCr)
                    lines.Add("  | " & s)
                Next
            Next
            For i As Integer = 1 To Tables.Count
                Tables.Item(i).Describe(i, lines)
            Next
        End Sub
    End Class

    Public Class Sheet
        Friend ReadOnly Name As String = "Sheet1"
        Public ReadOnly Property TextBoxes As New TextBoxes
    End Class

    Public Class ModelLink
        Friend App As SolidEdgeFramework.Application
        Friend FileName As String
        ''' <summary>The document saved under FileName in this session (else an empty one).</summary>
        Public ReadOnly Property ModelDocument As Object
            Get
                Return App.OpenFile(FileName)
            End Get
        End Property
    End Class

    Public Class ModelLinks
        Inherits ItemList(Of ModelLink)
        Friend App As SolidEdgeFramework.Application
        Public Function Add(FileName As String) As ModelLink
            Return Append(New ModelLink With {.App = App, .FileName = Listing.FilePath(FileName)})
        End Function
    End Class

    Public Class Tables
        Inherits ItemList(Of Table)
        Public Function Add() As Table
            Return Append(New Table)
        End Function
    End Class

    Public Class Table
        Private ReadOnly m_Cells As New Dictionary(Of String, TableCell)
        Private m_Origin As Double() = {0, 0}

        Public ReadOnly Property Columns As New TableColumns
        Public ReadOnly Property Rows As New TableRows
        Public ReadOnly Property Titles As New TableTitles
        Public Property ShowColumnHeader As Boolean
        Public Property Margin As Double

        ''' <summary>The cell at 1-based Row and Column.</summary>
        Public Function Cell(Row As Integer, Column As Integer) As TableCell
            If Row < 1 OrElse Row > Rows.Count OrElse Column < 1 OrElse Column > Columns.Count Then Throw New ArgumentOutOfRangeException("Row", "No cell " & Row & ", " & Column & ".")
            Dim k As String = Row & "," & Column
            If Not m_Cells.ContainsKey(k) Then m_Cells(k) = New TableCell
            Return m_Cells(k)
        End Function

        Public Sub SetOrigin(x As Double, y As Double)
            m_Origin = {x, y}
        End Sub

        Friend Sub Describe(n As Integer, lines As List(Of String))
            lines.Add("Table " & n & " origin=" & Listing.P(m_Origin) & " margin=" & Listing.F(Margin) & " columnheader=" & ShowColumnHeader &
                      " columns=" & Columns.Count & " rows=" & Rows.Count)
            For Each t As TableTitle In Titles.L
                lines.Add("  Title " & Listing.Q(t.Value) & " " & t.Position.ToString())
            Next
            For c As Integer = 1 To Columns.Count
                lines.Add("  Column " & c & " header=" & Listing.Q(Columns.Item(c).Header) & " align=" & Columns.Item(c).DataAlignment.ToString())
            Next
            For r As Integer = 1 To Rows.Count
                Dim cells As New List(Of String)
                For c As Integer = 1 To Columns.Count
                    Dim v As TableCell = Nothing
                    cells.Add(If(m_Cells.TryGetValue(r & "," & c, v), Listing.Text(v.Value), ""))
                Next
                lines.Add("  Row " & r & ": " & String.Join(" | ", cells))
            Next
        End Sub
    End Class

    Public Class TableCell
        Public Property Value As Object = ""
    End Class

    Public Class TableColumn
        Public Property Header As String = ""
        Public Property DataAlignment As TextHorizontalAlignmentConstants
    End Class

    Public Class TableColumns
        Inherits ItemList(Of TableColumn)
        ''' <summary>Adds a column at the end.</summary>
        Public Function Add(Index As Integer, InsertAfter As Boolean) As TableColumn
            ' Index and InsertAfter are ignored in this stub, so every new column goes last; Solid
            ' Edge places the new column next to the one at Index, before or after it as
            ' InsertAfter says.
            Return Append(New TableColumn)
        End Function
    End Class

    Public Class TableRow
        Friend Owner As TableRows
        Public Sub Delete()
            Owner.L.Remove(Me)
        End Sub
    End Class

    Public Class TableRows
        Inherits ItemList(Of TableRow)
        ''' <summary>Adds a row at the end.</summary>
        Public Function Add(Index As Integer, InsertAfter As Boolean) As TableRow
            ' Index and InsertAfter are ignored here too, so every new row goes last; Solid Edge
            ' inserts the row next to the one at Index.
            Return Append(New TableRow With {.Owner = Me})
        End Function
    End Class

    Public Class TableTitle
        Public Property Value As String = ""
        Public Property Position As TitlePosition
    End Class

    Public Class TableTitles
        Inherits ItemList(Of TableTitle)
        Public Function Add() As TableTitle
            Return Append(New TableTitle)
        End Function
    End Class

End Namespace
