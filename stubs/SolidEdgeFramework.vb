' Stand-in for the CAD system's automation library (SolidEdgeFramework namespace): the application,
' its documents, units and custom properties, kept in memory. SaveAs writes a plain text listing of
' a document instead of a model file.
Imports System.Globalization
Imports System.IO

Namespace SolidEdgeFramework

    ''' <summary>The CAD application. CreateObject("SolidEdge.Application") makes one.</summary>
    <System.Runtime.InteropServices.ProgId("SolidEdge.Application")>
    Public Class Application
        ''' <summary>Every document saved or opened by file name, by its path with forward slashes.</summary>
        Friend ReadOnly Files As New Dictionary(Of String, SolidEdgeDocument)(StringComparer.OrdinalIgnoreCase)

        Public Sub New()
            Documents = New Documents(Me)
        End Sub

        ''' <summary>The release number, read by GetCAD as Val(Left(Version, 3)).</summary>
        Public ReadOnly Property Version As String
            Get
                Return "110.00"
            End Get
        End Property

        Public Property Visible As Boolean

        Public ReadOnly Property Documents As Documents

        ''' <summary>The document made last by Documents.Add, or Nothing.</summary>
        Public ReadOnly Property ActiveDocument As Object
            Get
                Return Documents.Active
            End Get
        End Property

        ''' <summary>The document saved under FileName in this session; else a new empty one of the kind its extension says.</summary>
        Friend Function OpenFile(FileName As String) As SolidEdgeDocument
            Dim p As String = Listing.FilePath(FileName)
            Dim d As SolidEdgeDocument = Nothing
            If Files.TryGetValue(p, d) Then Return d
            Select Case LCase(System.IO.Path.GetExtension(p))
                Case ".asm" : d = New SolidEdgeAssembly.AssemblyDocument(Me, "")
                Case ".dft" : d = New SolidEdgeDraft.DraftDocument(Me, "")
                Case Else : d = New SolidEdgePart.PartDocument(Me, "")
            End Select
            d.SetFile(p)
            Files(p) = d
            Return d
        End Function
    End Class

    Public Class Documents
        Private ReadOnly m_App As Application
        Friend ReadOnly List As New List(Of SolidEdgeDocument)
        Friend Active As SolidEdgeDocument

        Friend Sub New(app As Application)
            m_App = app
        End Sub

        ''' <summary>Makes a new document of the kind ProgID names and makes it the active document.</summary>
        Public Function Add(ProgID As String, Optional TemplateDoc As Object = Nothing) As Object
            Dim t As String = If(TemplateDoc Is Nothing OrElse TypeOf TemplateDoc Is System.Reflection.Missing, "", CStr(TemplateDoc))
            Dim d As SolidEdgeDocument
            Select Case ProgID
                Case "SolidEdge.PartDocument" : d = New SolidEdgePart.PartDocument(m_App, t)
                Case "SolidEdge.AssemblyDocument" : d = New SolidEdgeAssembly.AssemblyDocument(m_App, t)
                Case "SolidEdge.DraftDocument" : d = New SolidEdgeDraft.DraftDocument(m_App, t)
                Case Else : Throw New ArgumentException("Unknown document type: " & ProgID, "ProgID")
            End Select
            d.m_Name = d.Kind.Substring(0, d.Kind.Length - 8) & (List.Count + 1).ToString & d.Extension
            List.Add(d)
            Active = d
            Return d
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>The open document at that 1-based number.</summary>
        Default Public ReadOnly Property Item(Index As Integer) As SolidEdgeDocument
            Get
                Return List(Index - 1)
            End Get
        End Property
    End Class

    ''' <summary>What every document has: name, units, custom properties, the open sketch, and SaveAs.</summary>
    Public MustInherit Class SolidEdgeDocument
        Friend ReadOnly App As Application
        Friend ReadOnly Template As String
        Friend m_Name As String = ""
        Friend m_ActiveSketch As Object

        Friend Sub New(app As Application, template As String)
            Me.App = app
            Me.Template = template
        End Sub

        Friend ReadOnly Property Kind As String
            Get
                Return Me.GetType().Name
            End Get
        End Property

        Friend MustOverride ReadOnly Property Extension As String
        ''' <summary>Adds the lines that list this document's own content.</summary>
        Friend MustOverride Sub Describe(lines As List(Of String))

        Friend Sub SetFile(p As String)
            m_Name = System.IO.Path.GetFileName(p)
        End Sub

        ''' <summary>The file name it was saved under, else the name it was made with.</summary>
        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property

        ''' <summary>Closes the document (what was saved stays saved); if it was the active one, the newest one left becomes active.</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            If Not App.Documents.List.Remove(Me) Then Throw New InvalidOperationException("The document is not open.")
            If App.Documents.Active Is Me Then App.Documents.Active = App.Documents.List.LastOrDefault()
        End Sub

        Public ReadOnly Property UnitsOfMeasure As New UnitsOfMeasure
        ''' <summary>The property sets by name: Properties("Custom").</summary>
        Public ReadOnly Property Properties As New PropertySets

        ''' <summary>The sketch drawn last in this document, or Nothing.</summary>
        Public ReadOnly Property ActiveSketch As Object
            Get
                Return m_ActiveSketch
            End Get
        End Property

        ''' <summary>Writes the plain text listing of the document to NewName ('\' read as '/'), making its folder.</summary>
        Public Sub SaveAs(NewName As String)
            Dim p As String = Listing.FilePath(NewName)
            Dim dir As String = System.IO.Path.GetDirectoryName(p)
            If Not String.IsNullOrEmpty(dir) Then Directory.CreateDirectory(dir)
            SetFile(p)
            Dim lines As New List(Of String)
            lines.Add(Kind & " " & Listing.Q(m_Name) & If(Template = "", "", " template=" & Listing.Q(Template)))
            For i As Integer = 1 To UnitsOfMeasure.Count
                Dim u As UnitOfMeasure = UnitsOfMeasure.Item(i)
                lines.Add("UnitOfMeasure " & i & " " & u.m_Type & " Units=" & u.Units & " Precision=" & u.Precision)
            Next
            Describe(lines)
            For Each s As PropertySet In Properties.List
                lines.Add("Properties " & Listing.Q(s.m_Name) & " (" & s.Count & ")")
                For Each pr As [Property] In s.List
                    lines.Add(pr.Name & " = " & Listing.Text(pr.Value))
                Next
            Next
            File.WriteAllLines(p, lines)
            App.Files(p) = Me
        End Sub
    End Class

    Public Class UnitsOfMeasure
        Inherits ItemList(Of UnitOfMeasure)
        Friend Sub New()
            L.Add(New UnitOfMeasure("Length"))
            L.Add(New UnitOfMeasure("Angle"))
        End Sub
    End Class

    Public Class UnitOfMeasure
        Friend ReadOnly m_Type As String
        Friend Sub New(type As String)
            m_Type = type
        End Sub
        Public Property Units As Integer
        Public Property Precision As Integer = 4
    End Class

    Public Class PropertySets
        Friend ReadOnly List As New List(Of PropertySet)

        ''' <summary>The set named Index (made when first asked for), or the set at that 1-based number.</summary>
        Default Public ReadOnly Property Item(Index As Object) As PropertySet
            Get
                If TypeOf Index Is String Then
                    For Each s As PropertySet In List
                        If String.Equals(s.m_Name, Index, StringComparison.OrdinalIgnoreCase) Then Return s
                    Next
                    List.Add(New PropertySet(CStr(Index)))
                    Return List(List.Count - 1)
                End If
                Return List(CInt(Index) - 1)
            End Get
        End Property
    End Class

    Public Class PropertySet
        Friend ReadOnly m_Name As String
        Friend ReadOnly List As New List(Of [Property])

        Friend Sub New(name As String)
            m_Name = name
        End Sub

        ''' <summary>Adds the property; a name already there gets the new value instead.</summary>
        Public Function Add(Name As String, Value As Object) As [Property]
            For Each p As [Property] In List
                If String.Equals(p.Name, Name, StringComparison.OrdinalIgnoreCase) Then p.Value = Value : Return p
            Next
            List.Add(New [Property](Name, Value))
            Return List(List.Count - 1)
        End Function

        ''' <summary>The property named Index, or at that 1-based number; an unknown one throws.</summary>
        Default Public ReadOnly Property Item(Index As Object) As [Property]
            Get
                If TypeOf Index Is String Then
                    For Each p As [Property] In List
                        If String.Equals(p.Name, Index, StringComparison.OrdinalIgnoreCase) Then Return p
                    Next
                    Throw New ArgumentException("No property named " & CStr(Index), "Index")
                End If
                Return List(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
    End Class

    Public Class [Property]
        Friend Sub New(name As String, value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
        Public ReadOnly Property Name As String
        Public Property Value As Object
    End Class

    ''' <summary>An element of a part as seen through one occurrence of an assembly.</summary>
    Public Class Reference
        Friend ReadOnly Occurrence As Object
        Friend ReadOnly Entity As Object
        Friend Sub New(occurrence As Object, entity As Object)
            Me.Occurrence = occurrence
            Me.Entity = entity
        End Sub
    End Class

    ''' <summary>A 1-based collection, in the order its items were made.</summary>
    Public Class ItemList(Of T)
        Implements IEnumerable
        Friend ReadOnly L As New List(Of T)

        Default Public ReadOnly Property Item(Index As Integer) As T
            Get
                If Index < 1 OrElse Index > L.Count Then Throw New ArgumentOutOfRangeException("Index", Index, "There are " & L.Count & " items.")
                Return L(Index - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return L.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return L.GetEnumerator()
        End Function

        Friend Function Append(Of U As T)(item As U) As U
            L.Add(item)
            Return item
        End Function
    End Class

    ''' <summary>How the listing writes numbers, points and references to other elements.</summary>
    Friend NotInheritable Class Listing
        Friend Shared Function FilePath(name As String) As String
            Return If(name, "").Replace("\"c, "/"c)
        End Function

        Friend Shared Function F(d As Double) As String
            Return (Math.Round(d, 9) + 0.0).ToString("0.#########", CultureInfo.InvariantCulture)
        End Function

        Friend Shared Function P(ParamArray c() As Double) As String
            Return "(" & String.Join(", ", c.Select(Function(x) F(x))) & ")"
        End Function

        Friend Shared Function Q(s As String) As String
            Return """" & s & """"
        End Function

        ''' <summary>A value as text: numbers in invariant form, arrays and lists in brackets, elements by label.</summary>
        Friend Shared Function Text(o As Object) As String
            If o Is Nothing Then Return "Nothing"
            If TypeOf o Is String Then Return CStr(o)
            If TypeOf o Is Double OrElse TypeOf o Is Single OrElse TypeOf o Is Decimal Then Return F(CDbl(o))
            If TypeOf o Is IConvertible Then Return Convert.ToString(o, CultureInfo.InvariantCulture)
            If TypeOf o Is IEnumerable Then Return "[" & String.Join(", ", Items(o).Select(Function(x) Text(x))) & "]"
            Return Label(o)
        End Function

        ''' <summary>Short name of an element: its kind and name or number.</summary>
        Friend Shared Function Label(o As Object) As String
            If o Is Nothing Then Return "Nothing"
            Select Case True
                Case TypeOf o Is SolidEdgePart.RefPlane : Return "RefPlane " & Q(DirectCast(o, SolidEdgePart.RefPlane).Name)
                Case TypeOf o Is SolidEdgePart.RefAxis : Return "RefAxis " & Q(DirectCast(o, SolidEdgePart.RefAxis).Name)
                Case TypeOf o Is SolidEdgePart.Profile : Return "Profile " & Q(DirectCast(o, SolidEdgePart.Profile).Name)
                Case TypeOf o Is SolidEdgePart.PartFeature
                    Dim f = DirectCast(o, SolidEdgePart.PartFeature)
                    Return f.GetType().Name & " " & Q(f.Name)
                Case TypeOf o Is SolidEdgePart.KeyPointCurve : Return "KeyPointCurve " & Q(DirectCast(o, SolidEdgePart.KeyPointCurve).Name)
                Case TypeOf o Is SolidEdgeFrameworkSupport.Geometry2d
                    Dim g = DirectCast(o, SolidEdgeFrameworkSupport.Geometry2d)
                    Return g.GetType().Name & " " & g.Number
                Case TypeOf o Is SolidEdgeGeometry.Edge : Return DirectCast(o, SolidEdgeGeometry.Edge).Label
                Case TypeOf o Is SolidEdgeGeometry.Face : Return DirectCast(o, SolidEdgeGeometry.Face).Label
                Case TypeOf o Is SolidEdgeAssembly.Occurrence : Return "Occurrence " & Q(DirectCast(o, SolidEdgeAssembly.Occurrence).Name)
                Case TypeOf o Is Reference
                    Dim r = DirectCast(o, Reference)
                    Return Label(r.Occurrence) & " " & Label(r.Entity)
            End Select
            Return o.GetType().Name
        End Function

        ''' <summary>The items of an array or collection, or the single value itself.</summary>
        Friend Shared Function Items(o As Object) As List(Of Object)
            Dim r As New List(Of Object)
            If o Is Nothing OrElse TypeOf o Is System.Reflection.Missing Then Return r
            If TypeOf o Is IEnumerable AndAlso Not TypeOf o Is String Then
                For Each x As Object In DirectCast(o, IEnumerable)
                    r.Add(x)
                Next
            Else
                r.Add(o)
            End If
            Return r
        End Function

        ''' <summary>The numbers of an array or collection.</summary>
        Friend Shared Function Numbers(o As Object) As List(Of Double)
            Return Items(o).Select(Function(x) If(x Is Nothing, 0.0, CDbl(x))).ToList()
        End Function

        ''' <summary>An enum member's name for v, or v itself.</summary>
        Friend Shared Function EnumText(t As Type, v As Integer) As String
            Return If([Enum].IsDefined(t, v), [Enum].GetName(t, v), v.ToString())
        End Function
    End Class

    ''' <summary>Three-vector arithmetic on Double(2) arrays.</summary>
    Friend NotInheritable Class Vec
        Friend Shared Function V(x As Double, y As Double, z As Double) As Double()
            Return New Double() {x, y, z}
        End Function
        Friend Shared Function Add(a As Double(), b As Double(), Optional k As Double = 1) As Double()
            Return V(a(0) + k * b(0), a(1) + k * b(1), a(2) + k * b(2))
        End Function
        Friend Shared Function Subt(a As Double(), b As Double()) As Double()
            Return Add(a, b, -1)
        End Function
        Friend Shared Function Scale(a As Double(), k As Double) As Double()
            Return V(a(0) * k, a(1) * k, a(2) * k)
        End Function
        Friend Shared Function Dot(a As Double(), b As Double()) As Double
            Return a(0) * b(0) + a(1) * b(1) + a(2) * b(2)
        End Function
        Friend Shared Function Cross(a As Double(), b As Double()) As Double()
            Return V(a(1) * b(2) - a(2) * b(1), a(2) * b(0) - a(0) * b(2), a(0) * b(1) - a(1) * b(0))
        End Function
        Friend Shared Function Len(a As Double()) As Double
            Return Math.Sqrt(Dot(a, a))
        End Function
        Friend Shared Function Unit(a As Double()) As Double()
            Dim l As Double = Len(a)
            Return If(l = 0, V(0, 0, 0), Scale(a, 1 / l))
        End Function
        ''' <summary>a turned by angle (radians, right hand) about the unit direction k.</summary>
        Friend Shared Function Turn(a As Double(), k As Double(), angle As Double) As Double()
            Dim c As Double = Math.Cos(angle), s As Double = Math.Sin(angle)
            Return Add(Add(Scale(a, c), Scale(Cross(k, a), s)), Scale(k, Dot(k, a) * (1 - c)))
        End Function
        ''' <summary>Point p turned by angle about the line through o along the unit direction k.</summary>
        Friend Shared Function TurnAbout(p As Double(), o As Double(), k As Double(), angle As Double) As Double()
            Return Add(o, Turn(Subt(p, o), k, angle))
        End Function
        Friend Shared Function Text(a As Double()) As String
            Return Listing.P(a)
        End Function
    End Class

End Namespace
