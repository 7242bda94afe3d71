' Stand-in for Excel's and Office's object models: the enumerations that happydoc uses, with the
' values Excel documents. See README.md.
Namespace Excel

    Public Enum XlCutCopyMode
        xlCopy = 1
    End Enum

    Public Enum XlDirection
        xlDown = -4121
        xlToLeft = -4159
        xlToRight = -4161
        xlUp = -4162
    End Enum

    Public Enum XlBordersIndex
        xlEdgeLeft = 7
        xlEdgeRight = 10
    End Enum

    Public Enum XlBorderWeight
        xlThin = 2
    End Enum

End Namespace

Namespace Office

    Public Enum MsoAutoShapeType
        msoShapeRectangle = 1
    End Enum

    Public Enum MsoConnectorType
        msoConnectorStraight = 1
        msoConnectorElbow = 2
    End Enum

    Public Enum MsoArrowheadStyle
        msoArrowheadNone = 1
        msoArrowheadTriangle = 2
    End Enum

    Public Enum MsoTriState
        msoTrue = -1
    End Enum

End Namespace
