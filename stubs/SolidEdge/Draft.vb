' Stand-in for the Solid Edge COM API (namespace SolidEdgeDraft): a plain in-memory model that lets
' GearTeqSE run without the CAD system. Not the real API.

Imports System.Collections.Generic
Imports SolidEdgeFramework

Namespace SolidEdgeDraft

    Public Enum TitlePosition
        igHeader = 1
    End Enum

    ''' <summary>A drawing: one active sheet with text boxes, links to model documents, and tables.</summary>
    Public Class DraftDocument
        Inherits SolidEdgeDocument

        Friend Sub New()
            MyBase.New("Draft")
        End Sub

        Public ReadOnly Property ActiveSheet As New Sheet

        Public ReadOnly Property ModelLinks As New ModelLinks

        Public ReadOnly Property Tables As New Tables

        Friend Overrides Sub AddListing(ByVal lines As List(Of String))
            For Each l As ModelLink In ModelLinks.Items
                lines.Add("ModelLink: " & l.FileName)
            Next
            For Each t As SolidEdgeFrameworkSupport.TextBox In ActiveSheet.TextBoxes.Items
                lines.Add("TextBox: " & Listing.Text(t.Text))
            Next
            For Each t As Table In Tables.Items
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
        Friend Sub New()
        End Sub

        Public ReadOnly Property TextBoxes As New SolidEdgeFrameworkSupport.TextBoxes
    End Class

    ''' <summary>A link from the drawing to a model file.</summary>
    Public Class ModelLink
        Friend ReadOnly FileName As String

        Friend Sub New(ByVal strFile As String, ByVal objDocument As Object)
            FileName = strFile
            ModelDocument = objDocument
        End Sub

        ''' <summary>The linked document (Nothing when its file was not saved in this session).</summary>
        Public ReadOnly Property ModelDocument As Object
    End Class

    Public Class ModelLinks
        Inherits ItemList(Of ModelLink)

        ''' <summary>Links the document saved under this path in this session (or just the path, when none was).</summary>
        Public Function Add(ByVal Filename As String) As ModelLink
            Return Keep(New ModelLink(Filename, Session.FindSaved(Filename)))
        End Function
    End Class

    Public Class Tables
        Inherits ItemList(Of Table)

        ''' <summary>A new empty table.</summary>
        Public Function Add() As Table
            Return Keep(New Table)
        End Function
    End Class

    ''' <summary>A table of rows and columns; Item(row, column) is a cell (1-based, within the table).</summary>
    Public Class Table
        Friend Sub New()
            Columns = New TableColumns(Me)
            Rows = New TableRows(Me)
        End Sub

        Public ReadOnly Property Columns As TableColumns
        Public ReadOnly Property Rows As TableRows
        Public ReadOnly Property Titles As New TableTitles
        Public Property ShowColumnHeader As Boolean
        Public Property Margin As Double
        Friend OriginX As Double, OriginY As Double

        Public Sub SetOrigin(ByVal x As Double, ByVal y As Double)
            OriginX = x : OriginY = y
        End Sub

        Default Public ReadOnly Property Item(ByVal Row As Integer, ByVal Column As Integer) As TableCell
            Get
                Return Rows.Items(Row - 1).Cells(Column - 1)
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
        Inherits ItemList(Of TableColumn)

        Private ReadOnly m_Table As Table

        Friend Sub New(ByVal t As Table)
            m_Table = t
        End Sub

        ''' <summary>Adds this many columns at the right (each row gets an empty cell) and returns the last.</summary>
        Public Function Add(ByVal NumberOfColumns As Integer) As TableColumn
            For i As Integer = 1 To NumberOfColumns
                Items.Add(New TableColumn)
                For Each r As TableRow In m_Table.Rows.Items
                    r.Cells.Add(New TableCell)
                Next
            Next
            Return Items(Items.Count - 1)
        End Function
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
        Inherits ItemList(Of TableRow)

        Private ReadOnly m_Table As Table

        Friend Sub New(ByVal t As Table)
            m_Table = t
        End Sub

        ''' <summary>Adds this many rows at the bottom and returns the last.</summary>
        Public Function Add(ByVal NumberOfRows As Integer, Optional ByVal Append As Boolean = True) As TableRow
            For i As Integer = 1 To NumberOfRows
                Items.Add(New TableRow(Me, m_Table.Columns.Count))
            Next
            Return Items(Items.Count - 1)
        End Function
    End Class

    Public Class TableTitle
        Public Property Value As String = ""
        Public Property Position As TitlePosition = TitlePosition.igHeader
    End Class

    Public Class TableTitles
        Inherits ItemList(Of TableTitle)

        Public Function Add() As TableTitle
            Return Keep(New TableTitle)
        End Function
    End Class

End Namespace
