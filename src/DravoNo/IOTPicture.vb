Imports System.Runtime.InteropServices

''' <summary>
''' The drawing surface of a chart: its scales (user values to device units), drawing buffers that
''' graphs draw into and the chart composes, and the drawing calls (lines, polygons, text).
''' Colours are Win32/OLE colour numbers; fonts are the host's font objects.
''' </summary>
<Guid(IOTPictureGUID)> _
Public Interface IOTPicture

    ''' <summary>
    ''' Each enuScaleTypes value has its own user scale, and the conversion and area calls below
    ''' take the same value to say which scale they work in.
    ''' </summary>
    ReadOnly Property UserScales(ByVal nScale As enuScaleTypes) As TypeUserScale
    Property DrawScale() As enuScaleTypes
    ''' <summary>
    ''' Origin, width and height come back through the four ByRef arguments, and bUser picks user or
    ''' device units, as it does for WithinArea.
    ''' </summary>
    Sub GetScaleInfo(ByVal nScale As enuScaleTypes, ByVal bUser As Boolean, ByRef fOriginX As Single, ByRef fOriginY As Single, ByRef fWidth As Single, ByRef fHeight As Single)
    ''' <summary>
    ''' Only the Y axis has a conversion pair on this interface, and each direction takes the scale
    ''' to convert on.
    ''' </summary>
    Function YUserToDev(ByVal fY As Single, ByVal nScale As enuScaleTypes) As Single
    Function YDevToUser(ByVal fY As Single, ByVal nScale As enuScaleTypes) As Single
    ''' <summary>
    ''' bToScreen picks the direction, and the converted point comes back through fScreenX and
    ''' fScreenY.
    ''' </summary>
    Sub ScaleScreenCoordinates(ByVal bToScreen As Boolean, ByVal fX As Single, ByVal fY As Single, ByRef fScreenX As Single, ByRef fScreenY As Single)
    Function WithinArea(ByVal nScale As enuScaleTypes, ByVal fX As Single, ByVal fY As Single, ByVal bUser As Boolean) As Boolean
    ReadOnly Property OnePixelSizeX() As Single
    ReadOnly Property OnePixelSizeY() As Single
    ReadOnly Property RightTBO() As Integer
    ReadOnly Property BackColor() As Integer
    ReadOnly Property PriceScalePosition() As enuPriceScalePosition

    ''' <summary>
    ''' The Integer returned is the handle that EnableBuffer, ClearBuffer, DrawBuffer and
    ''' DestroyBuffer take, so a buffer is created before any of them is called on it.
    ''' </summary>
    Function CreateBuffer(ByVal oOwner As Object, ByVal nZOrder As enuZOrder, ByVal sName As String) As Integer
    Sub EnableBuffer(ByVal nBuffer As Integer, ByVal bEnable As Boolean, ByVal nOffset As Integer)
    Sub ClearBuffer(ByVal nBuffer As Integer)
    Sub DrawBuffer(ByVal nBuffer As Integer)
    Sub DestroyBuffer(ByVal nBuffer As Integer)

    Property LineWidth() As Integer
    Property LineStyle() As enuLineStyle
    ''' <summary>
    ''' Line has no width or style arguments, because LineWidth and LineStyle above are the
    ''' picture's settings for those; the scale here is a plain Integer.
    ''' </summary>
    Sub Line(ByVal nScale As Integer, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer)
    Sub Triangle(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal fX3 As Single, ByVal fY3 As Single, ByVal nBorderColor As Integer, ByVal nFillColor As Integer)
    ''' <summary>
    ''' nNumPoints says how many entries of afX and afY form the polygon, given separately from the
    ''' arrays' own lengths.
    ''' </summary>
    Sub Polygon(ByVal afX() As Single, ByVal afY() As Single, ByVal nNumPoints As Integer, ByVal nBorderColor As Integer, ByVal nFillColor As Integer)
    ''' <summary>
    ''' The Y array comes before the X array here, the reverse of Polygon's order.
    ''' </summary>
    Sub PolyLineIntoMargin(ByVal afY() As Single, ByVal afX() As Single, ByVal nNumPoints As Integer, ByVal nColor As Integer)
    ''' <summary>
    ''' nFormat is optional and defaults to left-top placement.
    ''' </summary>
    Sub Text(ByVal sText As String, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nColor As Integer, ByVal oFont As Object, Optional ByVal nFormat As enuTextFormat = enuTextFormat.enuTextFormatLeftTop)
    Sub ClipText(ByVal fX As Single, ByVal fY As Single, ByVal nFormat As enuTextFormat, ByVal fLeft As Single, ByVal fRight As Single, ByVal fTop As Single, ByVal fBottom As Single, ByVal sText As String, ByVal nColor As Integer, ByVal oFont As Object)
    ''' <summary>
    ''' These measure text in the same font object that Text and ClipText take, so a layout can be
    ''' sized before anything is drawn.
    ''' </summary>
    Function TextWidthEx(ByVal sText As String, ByVal oFont As Object) As Single
    Function TextHeightEx(ByVal sText As String, ByVal oFont As Object) As Single
    Function GetGraphFont() As Object
    Function LoadTexture(ByVal sPath As String, ByVal nSize As Integer, ByVal nTransparentColor As Integer) As Integer

End Interface
