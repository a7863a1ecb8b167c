' Stand-in for the Solid Edge COM API (the running session, shared helpers and the saved
' listing): a plain in-memory model that lets GearTeqSE run without the CAD system. Not the real API.

Imports System.Collections
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace SolidEdgeFramework

    ''' <summary>
    ''' The one "running Solid Edge" of this process. Every Application object is a view on it.
    ''' </summary>
    Friend NotInheritable Class Session

        Private Sub New()
        End Sub

        Friend Shared ReadOnly OpenDocuments As New List(Of SolidEdgeDocument)
        Friend Shared ActiveDocument As SolidEdgeDocument
        Friend Shared Visible As Boolean
        ''' <summary>Documents by the path they were last saved under (case-insensitive).</summary>
        Private Shared ReadOnly m_Saved As New Dictionary(Of String, SolidEdgeDocument)(StringComparer.OrdinalIgnoreCase)
        Private Shared ReadOnly m_Counters As New Dictionary(Of String, Integer)

        ''' <summary>Next number for a default name such as "Part1".</summary>
        Friend Shared Function NextNumber(ByVal strKind As String) As Integer
            Dim n As Integer = 0
            m_Counters.TryGetValue(strKind, n)
            m_Counters(strKind) = n + 1
            Return n + 1
        End Function

        Friend Shared Sub Open(ByVal doc As SolidEdgeDocument)
            OpenDocuments.Add(doc)
            ActiveDocument = doc
        End Sub

        ''' <summary>Both separators count the same, so "C:\a\b.par" and "C:/a/b.par" are one file.</summary>
        Friend Shared Function NormalizePath(ByVal strPath As String) As String
            Return strPath.Trim().Replace("\"c, "/"c)
        End Function

        ''' <summary>The file name part of a path, whichever separator it uses.</summary>
        Friend Shared Function FileNameOf(ByVal strPath As String) As String
            Dim s As String = NormalizePath(strPath)
            Return s.Substring(s.LastIndexOf("/"c) + 1)
        End Function

        Friend Shared Sub RememberSaved(ByVal strPath As String, ByVal doc As SolidEdgeDocument)
            m_Saved(NormalizePath(strPath)) = doc
        End Sub

        ''' <summary>The document last saved under this path, or Nothing.</summary>
        Friend Shared Function FindSaved(ByVal strPath As String) As SolidEdgeDocument
            Dim doc As SolidEdgeDocument = Nothing
            m_Saved.TryGetValue(NormalizePath(strPath), doc)
            Return doc
        End Function

    End Class

    ''' <summary>What the collections share: their items, counted and indexed from 1, and For Each.</summary>
    Public MustInherit Class ItemList(Of T)
        Implements IEnumerable

        Friend ReadOnly Items As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>The item at a 1-based position.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As T
            Get
                Return Items(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

        ''' <summary>Adds the item and returns it.</summary>
        Friend Function Keep(Of U As T)(ByVal x As U) As U
            Items.Add(x)
            Return x
        End Function
    End Class

    ''' <summary>Number formatting for the listing (invariant culture, rounding noise removed).</summary>
    Friend NotInheritable Class Listing

        Private Sub New()
        End Sub

        Friend Shared Function Num(ByVal value As Double) As String
            Dim v As Double = Math.Round(value, 12)
            If v = 0 Then v = 0 ' turns -0 into 0
            Return v.ToString("G15", CultureInfo.InvariantCulture)
        End Function

        Friend Shared Function Text(ByVal value As Object) As String
            If value Is Nothing Then Return ""
            Dim s As String = Convert.ToString(value, CultureInfo.InvariantCulture)
            Return s.Replace(vbCrLf, " | ").Replace(vbCr, " | ").Replace(vbLf, " | ")
        End Function

        Friend Shared Sub Write(ByVal strPath As String, ByVal lines As List(Of String))
            File.WriteAllText(strPath, String.Join(vbLf, lines) & vbLf, New UTF8Encoding(False))
        End Sub

    End Class

    ''' <summary>A point or direction in model space (metres).</summary>
    Friend Structure V3
        Friend X As Double
        Friend Y As Double
        Friend Z As Double

        Friend Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub

        Public Shared Operator +(ByVal a As V3, ByVal b As V3) As V3
            Return New V3(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator

        Public Shared Operator -(ByVal a As V3, ByVal b As V3) As V3
            Return New V3(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator

        Public Shared Operator *(ByVal a As V3, ByVal k As Double) As V3
            Return New V3(a.X * k, a.Y * k, a.Z * k)
        End Operator

        Friend Function Dot(ByVal b As V3) As Double
            Return X * b.X + Y * b.Y + Z * b.Z
        End Function

        Friend Function Cross(ByVal b As V3) As V3
            Return New V3(Y * b.Z - Z * b.Y, Z * b.X - X * b.Z, X * b.Y - Y * b.X)
        End Function

        Friend Function Length() As Double
            Return Math.Sqrt(Dot(Me))
        End Function

        Friend Function Unit() As V3
            Return Me * (1.0 / Length())
        End Function

        ''' <summary>Turns this vector about the unit direction k by the angle (right-hand rule).</summary>
        Friend Function Rotated(ByVal k As V3, ByVal dblAngle As Double) As V3
            Dim c As Double = Math.Cos(dblAngle), s As Double = Math.Sin(dblAngle)
            Return Me * c + k.Cross(Me) * s + k * (k.Dot(Me) * (1 - c))
        End Function
    End Structure

End Namespace
