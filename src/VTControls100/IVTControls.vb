' Declares the contract each control in this library implements, together with the enumerations it
' uses for control kind, texture style, alignment and sliding state. Advise takes the
' IVTControlsClient that a control reports back to. The rest of the members cover layout,
' appearance, parent and docking, sliding, blinking, selection and option groups. The Style
' property is an enuTextureID, the same value used to index gaoTexture.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DravoNo

<Guid(modGUIDs.IVTControls_GUID)> Public Interface IVTControls
    Sub Advise(ByVal oClient As IVTControlsClient)

    ReadOnly Property ControlType() As enuControlTypes

    ''' <summary>
    ''' Numbering starts at 1, so 0 is not a valid control type; the last member, enuControlsLayout,
    ''' is 18.
    ''' </summary>
    Enum enuControlTypes
        enuControlsButton = 1
        enuControlsToolTip
        enuControlsLabel
        enuControlsHScrollbar
        enuControlsVScrollbar
        enuControlsCheckbox
        enuControlsComboBox
        enuControlsOptionButton
        enuControlsFrame
        enuControlsStatusbar
        enuControlsGrid
        enuControlsClock
        enuControlsDisplayColors
        enuControlsWorldGrid
        enuControlsAlerts
        enuControlsChartBook
        enuControlsFL
        enuControlsLayout
    End Enum

    ''' <summary>
    ''' Values run from 0 (enuTextureButtonPlain) to 23 (enuTexturePencil). nMaxTexture, 24, is the
    ''' upper bound used to size gaoTexture, which gives 25 slots.
    ''' </summary>
    Enum enuTextureID
        enuTextureButtonPlain = 0
        enuTextureButtonRound
        enuTextureCloseButton
        enuTextureToolTip
        enuTextureHScrollbar
        enuTextureVScrollbar
        enuTextureCheckBox
        enuTextureCheckboxRound
        enuTextureCheckMark
        enuTextureOptionButton
        enuTextureOptionButtonRound
        enuTextureComboBox
        enuTextureFrame
        enuTextureFrameThin
        enuTextureWhiteSquare
        enuTextureRTStatus
        enuTextureMarker
        enuTextureLocks
        enuTextureVolume
        enuTextureToolbarButtonRight
        enuTextureToolbarButtonLeft
        enuTextureToolbarButtonTop
        enuTextureToolbarButtonBottom
        enuTexturePencil
        nMaxTexture
    End Enum

    Property Left() As Single
    Property Top() As Single
    Property Width() As Single
    Property Height() As Single
    Property Name() As String
    Property Parent() As IVTControls
    Property Caption() As String
    Property ToolTip() As String
    Property Visible() As Boolean

    Property Enabled() As Boolean
    Property Font() As stdole.Font
    Property BackColor() As Integer
    Property ForeColor() As Integer

    Enum enuAlignment
        vbLeftJustify = 0
        vbRightJustify
        vbCenter
    End Enum

    Property Alignment() As enuAlignment
    Property Style() As enuTextureID
    Property Align() As Short

    Property DockedControl() As IVTControls

    ''' <summary>
    ''' Implicitly numbered 0 to 3, so the restored state is 0, the value of an unset field of this
    ''' type.
    ''' </summary>
    Enum enuSlidingState
        enuSlidingStateRestored
        enuSlidingStateMinimizing
        enuSlidingStateMinimized
        enuSlidingStateRestoring
    End Enum

    ReadOnly Property SlidingState() As enuSlidingState

    Function Reset() As Boolean
    Sub ResetSelection(ByVal oSource As IVTControls)
    Sub Blink(ByVal bActive As Boolean)
    Sub Move(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single)
    ''' <summary>
    ''' sName is ByRef, so an implementation can hand a name back through it as well as return the
    ''' Boolean.
    ''' </summary>
    Function Dirty(ByRef sName As String) As Boolean
    Sub Slide(ByVal bIn As Boolean)
    Function DropSupported(ByVal fX As Single, ByVal fY As Single) As Boolean
    Sub ClearOptionGroup(ByVal oControlClicked As IVTControls)
End Interface
