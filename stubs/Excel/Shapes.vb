' Stand-in for Excel's object model: the shapes and connectors drawn on a worksheet.
' See README.md.
Namespace Excel

    Public Class Shapes
        Friend ReadOnly List As New List(Of Shape)

        Public Function AddShape(Type As Office.MsoAutoShapeType, Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            Return Add(New Shape With {.AutoShapeType = Type, .Left = Left, .Top = Top, .Width = Width, .Height = Height})
        End Function

        Public Function AddConnector(Type As Office.MsoConnectorType, BeginX As Single, BeginY As Single, EndX As Single, EndY As Single) As Shape
            Return Add(New Shape With {.ConnectorType = Type, .BeginX = BeginX, .BeginY = BeginY, .EndX = EndX, .EndY = EndY})
        End Function

        ''' <summary>The shape of that name, as a range of one; fails when there is none.</summary>
        Public Function Range(Index As Object) As ShapeRange
            Dim found As Shape = Find(CStr(Index))
            If found Is Nothing Then Throw New COMException("The item with the specified name wasn't found: " & CStr(Index))
            Return New ShapeRange(found)
        End Function

        Friend Function Find(name As String) As Shape
            Return List.Find(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Private Function Add(shape As Shape) As Shape
            shape.Name = If(shape.ConnectorType = 0, "Rectangle ", "Connector ") & (List.Count + 1)
            shape.ConnectorFormat = New ConnectorFormat(shape)
            List.Add(shape)
            Return shape
        End Function
    End Class

    Public Class ShapeRange
        Private ReadOnly _shape As Shape

        Friend Sub New(shape As Shape)
            _shape = shape
        End Sub

        Public Function Item(Index As Object) As Shape
            If CInt(Index) <> 1 Then Throw New COMException("The index into the specified collection is out of bounds.")
            Return _shape
        End Function
    End Class

    Public Class Shape
        Public Name As String
        Friend AutoShapeType As Office.MsoAutoShapeType
        Friend ConnectorType As Office.MsoConnectorType
        Friend Left, Top, Width, Height As Single
        Friend BeginX, BeginY, EndX, EndY As Single
        Public ReadOnly TextFrame As New TextFrame()
        Public ReadOnly Line As New LineFormat()
        Public ConnectorFormat As ConnectorFormat

        ''' <summary>Connection sites of a rectangle, counterclockwise from the top: 1 top, 2 left, 3 bottom, 4 right.</summary>
        Friend Sub SitePoint(site As Integer, ByRef x As Single, ByRef y As Single)
            x = If(site = 2, Left, If(site = 4, Left + Width, Left + Width / 2))
            y = If(site = 1, Top, If(site = 3, Top + Height, Top + Height / 2))
        End Sub
    End Class

    Public Class TextFrame
        Friend Text As String = String.Empty
        Friend ReadOnly Font As New Font()

        ''' <summary>
        ''' Start and Length are ignored in this stub, so the result always covers the whole text;
        ''' in Excel, Characters(Start, Length) covers only that span and setting its Text replaces
        ''' only it.
        ''' </summary>
        Public Function Characters(Optional Start As Object = Nothing, Optional Length As Object = Nothing) As Characters
            Return New Characters(Me)
        End Function
    End Class

    Public Class Characters
        Private ReadOnly _frame As TextFrame

        Friend Sub New(frame As TextFrame)
            _frame = frame
        End Sub

        Public Property Text As String
            Get
                Return _frame.Text
            End Get
            Set(value As String)
                _frame.Text = value
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                ' Every span shares the frame's one font here, so a color set through any
                ' Characters call colors all the text, unlike Excel, where font settings apply per
                ' character.
                Return _frame.Font
            End Get
        End Property
    End Class

    Public Class Font
        Public Color As Integer
    End Class

    Public Class LineFormat
        Public Weight As Single = 0.75
        Public Visible As Office.MsoTriState = Office.MsoTriState.msoTrue
        Public ReadOnly ForeColor As New ColorFormat()
        Public EndArrowheadStyle As Office.MsoArrowheadStyle = Office.MsoArrowheadStyle.msoArrowheadNone
    End Class

    Public Class ColorFormat
        Public RGB As Integer
    End Class

    ''' <summary>Records which shapes a connector joins and moves its ends onto their connection sites.</summary>
    Public Class ConnectorFormat
        Private ReadOnly _connector As Shape
        Friend BeginShape, EndShape As String
        Friend BeginSite, EndSite As Integer

        Friend Sub New(connector As Shape)
            _connector = connector
        End Sub

        Public Sub BeginConnect(ConnectedShape As Shape, ConnectionSite As Integer)
            BeginShape = ConnectedShape.Name
            BeginSite = ConnectionSite
            ConnectedShape.SitePoint(ConnectionSite, _connector.BeginX, _connector.BeginY)
        End Sub

        Public Sub EndConnect(ConnectedShape As Shape, ConnectionSite As Integer)
            EndShape = ConnectedShape.Name
            EndSite = ConnectionSite
            ConnectedShape.SitePoint(ConnectionSite, _connector.EndX, _connector.EndY)
        End Sub
    End Class

End Namespace
