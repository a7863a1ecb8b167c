' Stand-in for the Solid Edge COM API (namespace SolidEdgeFramework): a plain in-memory model that
' lets GearTeqSE run without the CAD system. Not the real API.

Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Namespace SolidEdgeFramework

    ''' <summary>
    ''' The application object. Every instance is a view on the one session of this process, so
    ''' CreateObject("SolidEdge.Application") and the GetObject stand-in reach the same documents.
    ''' </summary>
    <ComVisible(True), ProgId("SolidEdge.Application")>
    Public Class Application

        Public Sub New()
        End Sub

        Public ReadOnly Property Documents As New Documents

        ''' <summary>The document made or activated last, or Nothing when none is open.</summary>
        Public ReadOnly Property ActiveDocument As Object
            Get
                Return Session.ActiveDocument
            End Get
        End Property

        ''' <summary>The release of this stand-in, "114.00.00.000" (release 114, the newest the program knows).</summary>
        Public ReadOnly Property Version As String = "114.00.00.000"

        Public Property Visible As Boolean
            Get
                Return Session.Visible
            End Get
            Set(ByVal value As Boolean)
                Session.Visible = value
            End Set
        End Property

        ''' <summary>
        ''' Makes the open document with this name (or the file name of this path) the active one
        ''' and returns it with Errors = 0. When none matches, nothing changes, Errors = 1 and the
        ''' result is Nothing.
        ''' </summary>
        Public Function ActivateDoc2(ByVal Name As String, ByVal Silent As Boolean, ByRef Errors As Long) As Object
            For Each doc As SolidEdgeDocument In Session.OpenDocuments
                If String.Equals(doc.Name, Session.FileNameOf(Name), StringComparison.OrdinalIgnoreCase) Then
                    Session.ActiveDocument = doc
                    Errors = 0
                    Return doc
                End If
            Next
            Errors = 1
            Return Nothing
        End Function

    End Class

    ''' <summary>The open documents of the session.</summary>
    Public Class Documents

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Makes a new part, assembly or draft document (by ProgID), opens it and makes it active.
        ''' A new document starts from its template, so a template file that is not there fails.
        ''' </summary>
        Public Function Add(ByVal ProgID As String, Optional ByVal TemplateDoc As Object = Nothing) As Object
            If TemplateDoc IsNot Nothing AndAlso Not IO.File.Exists(CStr(TemplateDoc)) Then Throw New IO.FileNotFoundException("The template file was not found.", CStr(TemplateDoc))
            Dim doc As SolidEdgeDocument
            Select Case UCase(ProgID)
                Case "SOLIDEDGE.PARTDOCUMENT"
                    doc = New SolidEdgePart.PartDocument()
                Case "SOLIDEDGE.ASSEMBLYDOCUMENT"
                    doc = New SolidEdgeAssembly.AssemblyDocument()
                Case Else
                    doc = New SolidEdgeDraft.DraftDocument()
            End Select
            Session.Open(doc)
            Return doc
        End Function

    End Class

    ''' <summary>
    ''' What every document has: a name, custom properties, units, and SaveAs, which writes a
    ''' plain-text listing of the document and keeps it under that path.
    ''' </summary>
    Public MustInherit Class SolidEdgeDocument

        ''' <summary>"Part", "Assembly" or "Draft": the word the listing starts with.</summary>
        Friend ReadOnly Kind As String

        Friend Sub New(ByVal strKind As String)
            Kind = strKind
            Name = strKind & Session.NextNumber(strKind).ToString()
        End Sub

        ''' <summary>Adds the document's own lines to the listing.</summary>
        Friend MustOverride Sub AddListing(ByVal lines As List(Of String))

        ''' <summary>"Part1" and so on; after SaveAs, the file name it was saved under.</summary>
        Friend Name As String

        Public ReadOnly Property Properties As New PropertySets

        Public ReadOnly Property UnitsOfMeasure As New UnitsOfMeasure

        ''' <summary>The profile being edited (a part's newest profile, unless it was ended), else Nothing.</summary>
        Public Overridable ReadOnly Property ActiveSketch As Object
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Writes the listing to NewName (UTF-8 text) and keeps the document under that path, so
        ''' Occurrences.AddByFilename and ModelLinks.Add find it again.
        ''' </summary>
        Public Sub SaveAs(ByVal NewName As String)
            Dim lines As New List(Of String)
            lines.Add("Document: " & Kind)
            lines.Add("Path: " & NewName)
            AddListing(lines)
            For Each p As [Property] In Properties.Item("Custom").Items
                lines.Add("Property: " & p.Name & " = " & Listing.Text(p.Value))
            Next
            Listing.Write(NewName, lines)
            Name = Session.FileNameOf(NewName)
            Session.RememberSaved(NewName, Me)
        End Sub

    End Class

    ''' <summary>The document's units by index (Item(1) is the length unit), made on first use.</summary>
    Public Class UnitsOfMeasure
        Private ReadOnly m_Items As New Dictionary(Of Integer, UnitOfMeasure)

        Default Public ReadOnly Property Item(ByVal Index As Integer) As UnitOfMeasure
            Get
                If Not m_Items.ContainsKey(Index) Then m_Items(Index) = New UnitOfMeasure
                Return m_Items(Index)
            End Get
        End Property
    End Class

    Public Class UnitOfMeasure
        Public Property Units As Integer
        Public Property Precision As Integer
    End Class

    ''' <summary>An entity of a part seen through an occurrence of an assembly.</summary>
    Public Class Reference
        Friend ReadOnly Occurrence As Object
        Friend ReadOnly Entity As Object

        Friend Sub New(ByVal objOccurrence As Object, ByVal objEntity As Object)
            Occurrence = objOccurrence
            Entity = objEntity
        End Sub
    End Class

    ''' <summary>The property sets of a document by name ("Custom" and the like), made on first use.</summary>
    Public Class PropertySets
        Private ReadOnly m_Sets As New Dictionary(Of String, Properties)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal Index As Object) As Properties
            Get
                If Not m_Sets.ContainsKey(CStr(Index)) Then m_Sets(CStr(Index)) = New Properties
                Return m_Sets(CStr(Index))
            End Get
        End Property
    End Class

    ''' <summary>One property set: named values in the order they were added.</summary>
    Public Class Properties
        Friend ReadOnly Items As New List(Of [Property])

        ''' <summary>Adds a property, or gives an existing one of that name the new value.</summary>
        Public Function Add(ByVal Name As String, ByVal Value As Object) As [Property]
            Dim p As [Property] = Find(Name)
            If p Is Nothing Then
                p = New [Property](Name)
                Items.Add(p)
            End If
            p.Value = Value
            Return p
        End Function

        ''' <summary>A property by name. An unknown name throws ArgumentException.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As [Property]
            Get
                Dim p As [Property] = Find(CStr(Index))
                If p Is Nothing Then Throw New ArgumentException("There is no property named " & CStr(Index) & ".", "Index")
                Return p
            End Get
        End Property

        Private Function Find(ByVal strName As String) As [Property]
            Return Items.Find(Function(p) String.Equals(p.Name, strName, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class [Property]
        Friend ReadOnly Name As String

        Friend Sub New(ByVal strName As String)
            Name = strName
        End Sub

        Public Property Value As Object
    End Class

End Namespace
