' Stand-in for the netDxf library (not served here): the members CreateBS calls, and a writer of a plain ASCII DXF.
Imports System.Globalization
Imports System.IO

Namespace netDxf

    Public Class AciColor
        Public Property Index As Short

        Public Sub New(index As Short)
            Me.Index = index
        End Sub

        Public Shared ReadOnly Property Red As AciColor
            Get
                Return New AciColor(1)
            End Get
        End Property
    End Class

    Public Structure Vector3
        Public X, Y, Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
    End Structure

    Public Class DxfDocument
        Public ReadOnly DrawingVariables As New Header.HeaderVariables
        Public ReadOnly Layers As New List(Of Tables.Layer)
        Private ReadOnly added As New List(Of Entities.EntityObject)

        Public Sub AddEntity(entity As Entities.EntityObject)
            added.Add(entity)
        End Sub

        ''' <summary>
        ''' isBinary is ignored and the file is always ASCII text, whereas netDxf writes a binary
        ''' DXF when it is True.
        ''' </summary>
        Public Sub Save(file As String, isBinary As Boolean)
            Dim w As New StringWriter(CultureInfo.InvariantCulture)
            Dim pair = Sub(code As Integer, value As Object) w.Write(code & vbLf & Convert.ToString(value, CultureInfo.InvariantCulture) & vbLf)
            Dim point = Sub(code As Integer, v As Vector3)
                            pair(code, v.X) : pair(code + 10, v.Y) : pair(code + 20, v.Z)
                        End Sub
            Dim table = Sub(name As String, count As Integer)
                            pair(0, "TABLE") : pair(2, name) : pair(70, count)
                        End Sub
            Dim layers As New Dictionary(Of String, Tables.Layer)
            Dim styles As New Dictionary(Of String, Tables.TextStyle)
            For Each l In Me.Layers.Concat(added.Select(Function(e) e.Layer))
                layers(l.Name) = l
            Next
            For Each t In added.OfType(Of Entities.Text)()
                styles(t.Style.Name) = t.Style
            Next

            pair(0, "SECTION") : pair(2, "HEADER")
            pair(9, "$ACADVER") : pair(1, "AC" & CInt(DrawingVariables.AcadVer))
            pair(9, "$INSUNITS") : pair(70, CInt(DrawingVariables.InsUnits))
            pair(9, "$LUNITS") : pair(70, CInt(DrawingVariables.LUnits))
            pair(0, "ENDSEC") : pair(0, "SECTION") : pair(2, "TABLES")
            table("LTYPE", 1)
            pair(0, "LTYPE") : pair(2, Tables.LineType.Continuous.Name) : pair(70, 0) : pair(3, "Solid line") : pair(72, 65) : pair(73, 0) : pair(40, 0.0)
            pair(0, "ENDTAB")
            table("LAYER", layers.Count)
            For Each l In layers.Values
                pair(0, "LAYER") : pair(2, l.Name) : pair(70, 0) : pair(62, l.Color.Index) : pair(6, l.LineType.Name)
            Next
            pair(0, "ENDTAB")
            table("STYLE", styles.Count)
            For Each s In styles.Values
                pair(0, "STYLE") : pair(2, s.Name) : pair(70, 0) : pair(40, 0.0) : pair(41, 1.0) : pair(50, 0.0) : pair(71, 0) : pair(42, 2.5) : pair(3, s.Font) : pair(4, "")
            Next
            pair(0, "ENDTAB") : pair(0, "ENDSEC")
            pair(0, "SECTION") : pair(2, "ENTITIES")
            For Each e In added
                If TypeOf e Is Entities.Line Then
                    Dim l = DirectCast(e, Entities.Line)
                    pair(0, "LINE") : pair(8, l.Layer.Name) : point(10, l.StartPoint) : point(11, l.EndPoint)
                Else
                    Dim t = DirectCast(e, Entities.Text)
                    pair(0, "TEXT") : pair(8, t.Layer.Name) : point(10, t.Position) : pair(40, t.Height) : pair(1, t.Value) : pair(7, t.Style.Name)
                    If t.Alignment = Entities.TextAlignment.BaselineCenter Then pair(72, 1) : point(11, t.Position)
                End If
            Next
            pair(0, "ENDSEC") : pair(0, "EOF")
            IO.File.WriteAllText(file, w.ToString())
        End Sub
    End Class
End Namespace

Namespace netDxf.Units
    Public Enum LinearUnitType
        [Decimal] = 2
    End Enum

    Public Enum DrawingUnits
        Inches = 1
    End Enum
End Namespace

Namespace netDxf.Header
    Public Enum DxfVersion
        AutoCad2000 = 1015
    End Enum

    Public Class HeaderVariables
        Public Property LUnits As Units.LinearUnitType
        Public Property InsUnits As Units.DrawingUnits
        Public Property AcadVer As DxfVersion
    End Class
End Namespace

Namespace netDxf.Tables
    Public Class LineType
        Public ReadOnly Name As String

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Shared ReadOnly Continuous As New LineType("Continuous")
    End Class

    Public Class Layer
        Public ReadOnly Name As String
        Public Property Color As New AciColor(7)
        Public Property LineType As LineType = LineType.Continuous

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class TextStyle
        Public ReadOnly Name, Font As String

        Public Sub New(font As String)
            Me.Name = font : Me.Font = font
        End Sub
    End Class
End Namespace

Namespace netDxf.Entities
    Public Enum TextAlignment
        BaselineLeft
        BaselineCenter
    End Enum

    Public MustInherit Class EntityObject
        Public Property Layer As Tables.Layer = New Tables.Layer("0")
    End Class

    Public Class Line
        Inherits EntityObject
        Public ReadOnly StartPoint, EndPoint As Vector3

        Public Sub New(startPoint As Vector3, endPoint As Vector3)
            Me.StartPoint = startPoint : Me.EndPoint = endPoint
        End Sub
    End Class

    Public Class Text
        Inherits EntityObject
        Public ReadOnly Value As String, Position As Vector3, Height As Double, Style As Tables.TextStyle
        Public Property Alignment As TextAlignment

        Public Sub New(value As String, position As Vector3, height As Double, style As Tables.TextStyle)
            Me.Value = value : Me.Position = position : Me.Height = height : Me.Style = style
        End Sub
    End Class
End Namespace
