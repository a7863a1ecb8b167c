' Stand-in for the Solid Edge COM API (namespace SolidEdgeFramework): a plain in-memory model that
' lets GearTeqSE run without the CAD system. Not the real API.

Imports System.Collections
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

        Public ReadOnly Property Documents As Documents
            Get
                Return Documents.Instance
            End Get
        End Property

        ''' <summary>The document made or activated last, or Nothing when none is open.</summary>
        Public ReadOnly Property ActiveDocument As Object
            Get
                Return Session.ActiveDocument
            End Get
        End Property

        ''' <summary>The release of this stand-in, "114.00.00.000" (release 114, the newest the program knows).</summary>
        Public ReadOnly Property Version As String
            Get
                Return "114.00.00.000"
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return Session.Visible
            End Get
            Set(ByVal value As Boolean)
                Session.Visible = value
            End Set
        End Property

        ''' <summary>
        ''' Makes the open document with this name (or this saved path, or this file name) the active
        ''' one and returns it with Errors = 0. When none matches, nothing changes, Errors = 1 and the
        ''' result is Nothing.
        ''' </summary>
        Public Function ActivateDoc2(ByVal Name As String, ByVal Silent As Boolean, ByRef Errors As Long) As Object
            Dim strWanted As String = Session.NormalizePath(Name)
            For Each doc As SolidEdgeDocument In Session.OpenDocuments
                If String.Equals(doc.Name, Name, StringComparison.OrdinalIgnoreCase) OrElse
                   (doc.FullName <> "" AndAlso String.Equals(Session.NormalizePath(doc.FullName), strWanted, StringComparison.OrdinalIgnoreCase)) OrElse
                   (doc.FullName <> "" AndAlso String.Equals(Session.FileNameOf(doc.FullName), Session.FileNameOf(Name), StringComparison.OrdinalIgnoreCase)) Then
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
        Implements IEnumerable

        Friend Shared ReadOnly Instance As New Documents

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Makes a new part, assembly or draft document (by ProgID), opens it and makes it active.
        ''' The template is recorded only; it need not exist here.
        ''' </summary>
        Public Function Add(ByVal ProgID As String, Optional ByVal TemplateDoc As Object = Nothing) As Object
            Dim doc As SolidEdgeDocument
            Select Case If(ProgID, "").Trim().ToUpperInvariant()
                Case "SOLIDEDGE.PARTDOCUMENT"
                    doc = New SolidEdgePart.PartDocument()
                Case "SOLIDEDGE.ASSEMBLYDOCUMENT"
                    doc = New SolidEdgeAssembly.AssemblyDocument()
                Case "SOLIDEDGE.DRAFTDOCUMENT"
                    doc = New SolidEdgeDraft.DraftDocument()
                Case Else
                    Throw New ArgumentException("Unknown document type: " & ProgID, "ProgID")
            End Select
            If TemplateDoc IsNot Nothing AndAlso TemplateDoc IsNot Reflection.Missing.Value Then
                ' A new document starts from its template, so a template that is not there fails.
                If Not IO.File.Exists(CStr(TemplateDoc)) Then Throw New IO.FileNotFoundException("The template file was not found.", CStr(TemplateDoc))
            End If
            Session.Open(doc)
            Return doc
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Session.OpenDocuments.Count
            End Get
        End Property

        ''' <summary>A document by 1-based position or by name.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                If TypeOf Index Is String Then
                    For Each doc As SolidEdgeDocument In Session.OpenDocuments
                        If String.Equals(doc.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return doc
                    Next
                    Throw New ArgumentException("No open document is named " & CStr(Index) & ".", "Index")
                End If
                Return Session.OpenDocuments(CInt(Index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New List(Of SolidEdgeDocument)(Session.OpenDocuments).GetEnumerator()
        End Function

    End Class

    ''' <summary>
    ''' What every document has: a name, the path it was saved under, custom properties, units, and
    ''' SaveAs, which writes a plain-text listing of the document and keeps it under that path.
    ''' </summary>
    Public MustInherit Class SolidEdgeDocument

        Private m_Name As String
        Private m_FullName As String = ""
        Private ReadOnly m_PropertySets As New PropertySets
        Private ReadOnly m_Units As New UnitsOfMeasure

        Friend Sub New(ByVal strKind As String)
            m_Name = strKind & Session.NextNumber(strKind).ToString()
        End Sub

        ''' <summary>"Part", "Assembly" or "Draft": the word the listing starts with.</summary>
        Friend MustOverride ReadOnly Property Kind As String

        ''' <summary>Adds the document's own lines to the listing.</summary>
        Friend MustOverride Sub AddListing(ByVal lines As List(Of String))

        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return m_FullName
            End Get
        End Property

        Public ReadOnly Property Properties As PropertySets
            Get
                Return m_PropertySets
            End Get
        End Property

        Public ReadOnly Property UnitsOfMeasure As UnitsOfMeasure
            Get
                Return m_Units
            End Get
        End Property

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
            If String.IsNullOrEmpty(NewName) Then Throw New ArgumentException("A file name is needed.", "NewName")
            Dim lines As New List(Of String)
            lines.Add("Document: " & Kind)
            lines.Add("Path: " & NewName)
            AddListing(lines)
            Dim custom As Properties = m_PropertySets.Find("Custom")
            If custom IsNot Nothing Then
                For Each p As [Property] In custom
                    lines.Add("Property: " & p.Name & " = " & Listing.Text(p.Value))
                Next
            End If
            Listing.Write(NewName, lines)
            m_FullName = NewName
            m_Name = Session.FileNameOf(NewName)
            Session.RememberSaved(NewName, Me)
        End Sub

    End Class

    ''' <summary>The document's units: Item(1) is the length unit.</summary>
    Public Class UnitsOfMeasure
        Private ReadOnly m_Items As New Dictionary(Of Integer, UnitOfMeasure)

        Default Public ReadOnly Property Item(ByVal Index As Integer) As UnitOfMeasure
            Get
                If Index < 1 Then Throw New ArgumentOutOfRangeException("Index")
                Dim u As UnitOfMeasure = Nothing
                If Not m_Items.TryGetValue(Index, u) Then
                    u = New UnitOfMeasure
                    m_Items(Index) = u
                End If
                Return u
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
                Dim strName As String = CStr(Index)
                Dim p As Properties = Find(strName)
                If p Is Nothing Then
                    p = New Properties
                    m_Sets(strName) = p
                End If
                Return p
            End Get
        End Property

        Friend Function Find(ByVal strName As String) As Properties
            Dim p As Properties = Nothing
            m_Sets.TryGetValue(strName, p)
            Return p
        End Function
    End Class

    ''' <summary>One property set: named values in the order they were added.</summary>
    Public Class Properties
        Implements IEnumerable

        Private ReadOnly m_Items As New List(Of [Property])

        ''' <summary>Adds a property, or gives an existing one of that name the new value.</summary>
        Public Function Add(ByVal Name As String, ByVal Value As Object) As [Property]
            If String.IsNullOrEmpty(Name) Then Throw New ArgumentException("A property needs a name.", "Name")
            Dim p As [Property] = Find(Name)
            If p Is Nothing Then
                p = New [Property](Name)
                m_Items.Add(p)
            End If
            p.Value = Value
            Return p
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        ''' <summary>A property by name (or 1-based position). An unknown name throws ArgumentException.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As [Property]
            Get
                If Index Is Nothing Then Throw New ArgumentException("No property name was given.", "Index")
                If TypeOf Index Is String Then
                    Dim p As [Property] = Find(CStr(Index))
                    If p Is Nothing Then Throw New ArgumentException("There is no property named " & CStr(Index) & ".", "Index")
                    Return p
                End If
                Return m_Items(CInt(Index) - 1)
            End Get
        End Property

        Private Function Find(ByVal strName As String) As [Property]
            For Each p As [Property] In m_Items
                If String.Equals(p.Name, strName, StringComparison.OrdinalIgnoreCase) Then Return p
            Next
            Return Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Items.GetEnumerator()
        End Function
    End Class

    Public Class [Property]
        Private ReadOnly m_Name As String

        Friend Sub New(ByVal strName As String)
            m_Name = strName
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property

        Public Property Value As Object
    End Class

End Namespace
