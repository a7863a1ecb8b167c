' Stand-in for the Solid Edge COM API (namespace SolidEdgeDraft): a plain in-memory model that lets
' GearTeqSE run without the CAD system. Not the real API.

Imports System.Collections
Imports System.Collections.Generic
Imports SolidEdgeFramework

Namespace SolidEdgeDraft

    Public Enum TitlePosition
        igHeader = 1
        igFooter = 2
    End Enum

    ''' <summary>A drawing: one active sheet with text boxes, links to model documents, and tables.</summary>
    Public Class DraftDocument
        Inherits SolidEdgeDocument

        Private ReadOnly m_Sheet As New Sheet("Sheet1")
        Private ReadOnly m_ModelLinks As New ModelLinks
        Private ReadOnly m_Tables As New Tables

        Friend Sub New()
            MyBase.New("Draft")
        End Sub

        Friend Overrides ReadOnly Property Kind As String
            Get
                Return "Draft"
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Sheet
            Get
                Return m_Sheet
            End Get
        End Property

        Public ReadOnly Property ModelLinks As ModelLinks
            Get
                Return m_ModelLinks
            End Get
        End Property

        Public ReadOnly Property Tables As Tables
            Get
                Return m_Tables
            End Get
        End Property

        Friend Overrides Sub AddListing(ByVal lines As List(Of String))
            For Each l As ModelLink In m_ModelLinks.Items
                lines.Add("ModelLink: " & l.FileName)
            Next
            For Each t As SolidEdgeFrameworkSupport.TextBox In m_Sheet.TextBoxes.Items
                lines.Add("TextBox: " & Listing.Text(t.Text))
            Next
            For Each t As Table In m_Tables.Items
                lines.Add("Table: rows=" & t.Rows.Count.ToString() & " columns=" & t.Columns.Count.ToString())
                For r As Integer = 1 To t.Rows.Count
                    For c As Integer = 1 To t.Columns.Count
                        Dim strValue As String = t.Item(r, c).Value
                        If Not String.IsNullOrEmpty(strValue) Then lines.Add("Cell(" & r.ToString() & "," & c.ToString() & "): " & Listing.Text(strValue))
                    Next
                Next
                For Each title As TableTitle In t.Titles.Items
                    lines.Add("Title: " & Listing.Text(title.Value))
                Next
            Next
        End Sub

    End Class

    Public Class Sheet
        Private ReadOnly m_TextBoxes As New SolidEdgeFrameworkSupport.TextBoxes

        Friend Sub New(ByVal strName As String)
            Name = strName
        End Sub

        Public Property Name As String

        Public ReadOnly Property TextBoxes As SolidEdgeFrameworkSupport.TextBoxes
            Get
                Return m_TextBoxes
            End Get
        End Property
    End Class

    ''' <summary>A link from the drawing to a model file.</summary>
    Public Class ModelLink
        Friend ReadOnly FileName As String
        Private ReadOnly m_Document As Object

        Friend Sub New(ByVal strFile As String, ByVal objDocument As Object)
            FileName = strFile
            m_Document = objDocument
        End Sub

        ''' <summary>The linked document (Nothing when its file was not saved in this session).</summary>
        Public ReadOnly Property ModelDocument As Object
            Get
                Return m_Document
            End Get
        End Property
    End Class

    Public Class ModelLinks
        Implements IEnumerable

        Friend ReadOnly Items As New List(Of ModelLink)

        ''' <summary>Links the document saved under this path in this session (or just the path, when none was).</summary>
        Public Function Add(ByVal Filename As String) As ModelLink
            If String.IsNullOrEmpty(Filename) Then Throw New ArgumentException("A file name is needed.", "Filename")
            Dim l As New ModelLink(Filename, Session.FindSaved(Filename))
            Items.Add(l)
            Return l
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As ModelLink
            Get
                If Index < 1 OrElse Index > Items.Count Then Throw New ArgumentOutOfRangeException("Index", "The drawing has no model link " & Index & ".")
                Return Items(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class Tables
        Implements IEnumerable

        Friend ReadOnly Items As New List(Of Table)

        ''' <summary>A new table with the given number of rows and columns (none by default).</summary>
        Public Function Add(Optional ByVal NumberOfRows As Integer = 0, Optional ByVal NumberOfColumns As Integer = 0) As Table
            Dim t As New Table
            If NumberOfColumns > 0 Then t.Columns.Add(NumberOfColumns)
            If NumberOfRows > 0 Then t.Rows.Add(NumberOfRows)
            Items.Add(t)
            Return t
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Table
            Get
                If Index < 1 OrElse Index > Items.Count Then Throw New ArgumentOutOfRangeException("Index")
                Return Items(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>A table of rows and columns; Item(row, column) is a cell (1-based, within the table).</summary>
    Public Class Table
        Private ReadOnly m_Columns As TableColumns
        Private ReadOnly m_Rows As TableRows
        Private ReadOnly m_Titles As New TableTitles

        Friend Sub New()
            m_Columns = New TableColumns(Me)
            m_Rows = New TableRows(Me)
        End Sub

        Public ReadOnly Property Columns As TableColumns
            Get
                Return m_Columns
            End Get
        End Property

        Public ReadOnly Property Rows As TableRows
            Get
                Return m_Rows
            End Get
        End Property

        Public ReadOnly Property Titles As TableTitles
            Get
                Return m_Titles
            End Get
        End Property

        Public Property ShowColumnHeader As Boolean
        Public Property Margin As Double
        Friend OriginX As Double, OriginY As Double

        Public Sub SetOrigin(ByVal x As Double, ByVal y As Double)
            OriginX = x : OriginY = y
        End Sub

        Default Public ReadOnly Property Item(ByVal Row As Integer, ByVal Column As Integer) As TableCell
            Get
                If Row < 1 OrElse Row > m_Rows.Count Then Throw New ArgumentOutOfRangeException("Row", "The table has no row " & Row & ".")
                If Column < 1 OrElse Column > m_Columns.Count Then Throw New ArgumentOutOfRangeException("Column", "The table has no column " & Column & ".")
                Return m_Rows.Items(Row - 1).Cells(Column - 1)
            End Get
        End Property
    End Class

    Public Class TableCell
        Public Property Value As String = ""
    End Class

    Public Class TableColumn
        Public Property Header As String = ""
        Public Property DataAlignment As SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants = SolidEdgeFrameworkSupport.TextHorizontalAlignmentConstants.igTextHzAlignLeft
    End Class

    Public Class TableColumns
        Private ReadOnly m_Table As Table
        Friend ReadOnly Items As New List(Of TableColumn)

        Friend Sub New(ByVal t As Table)
            m_Table = t
        End Sub

        ''' <summary>Adds this many columns at the right (each row gets an empty cell) and returns the last.</summary>
        Public Function Add(ByVal NumberOfColumns As Integer) As TableColumn
            If NumberOfColumns < 1 Then Throw New ArgumentOutOfRangeException("NumberOfColumns")
            Dim c As TableColumn = Nothing
            For i As Integer = 1 To NumberOfColumns
                c = New TableColumn
                Items.Add(c)
                For Each r As TableRow In m_Table.Rows.Items
                    r.Cells.Add(New TableCell)
                Next
            Next
            Return c
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As TableColumn
            Get
                If Index < 1 OrElse Index > Items.Count Then Throw New ArgumentOutOfRangeException("Index")
                Return Items(Index - 1)
            End Get
        End Property
    End Class

    Public Class TableRow
        Private ReadOnly m_Rows As TableRows
        Friend ReadOnly Cells As New List(Of TableCell)

        Friend Sub New(ByVal rows As TableRows, ByVal intColumns As Integer)
            m_Rows = rows
            For i As Integer = 1 To intColumns
                Cells.Add(New TableCell)
            Next
        End Sub

        ''' <summary>Removes the row from its table.</summary>
        Public Sub Delete()
            m_Rows.Items.Remove(Me)
        End Sub
    End Class

    Public Class TableRows
        Private ReadOnly m_Table As Table
        Friend ReadOnly Items As New List(Of TableRow)

        Friend Sub New(ByVal t As Table)
            m_Table = t
        End Sub

        ''' <summary>Adds this many rows at the bottom and returns the last.</summary>
        Public Function Add(ByVal NumberOfRows As Integer, Optional ByVal Append As Boolean = True) As TableRow
            If NumberOfRows < 1 Then Throw New ArgumentOutOfRangeException("NumberOfRows")
            Dim r As TableRow = Nothing
            For i As Integer = 1 To NumberOfRows
                r = New TableRow(Me, m_Table.Columns.Count)
                Items.Add(r)
            Next
            Return r
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As TableRow
            Get
                If Index < 1 OrElse Index > Items.Count Then Throw New ArgumentOutOfRangeException("Index")
                Return Items(Index - 1)
            End Get
        End Property
    End Class

    Public Class TableTitle
        Public Property Value As String = ""
        Public Property Position As TitlePosition = TitlePosition.igHeader
    End Class

    Public Class TableTitles
        Friend ReadOnly Items As New List(Of TableTitle)

        Public Function Add() As TableTitle
            Dim t As New TableTitle
            Items.Add(t)
            Return t
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As TableTitle
            Get
                If Index < 1 OrElse Index > Items.Count Then Throw New ArgumentOutOfRangeException("Index")
                Return Items(Index - 1)
            End Get
        End Property
    End Class

End Namespace
