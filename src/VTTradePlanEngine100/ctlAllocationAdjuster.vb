Option Strict Off
Option Explicit On

#If CODE_ANALYSIS Then
Imports System.Diagnostics.CodeAnalysis
#End If

Partial Friend Class ctlAllocationAdjuster
    Inherits DravoNo.ctlBase

#Region "Variables"
    ''' <summary>
    ''' Half the thumb's height, so the grab box is 20 px tall.
    ''' </summary>
    Private Const Y_OFFSET As Single = 10
    ''' <summary>
    ''' aoPoints must hold at least three points before any paint or mouse event. Index 0 is the tip
    ''' at the allocation's Y, index 1 is Y_OFFSET above it and index 2 is Y_OFFSET below it.
    ''' </summary>
    Private mtThumb As TypeThumb
    Private masLabels() As String = New String() {"100", "90", "80", "70", "60", "50", "40", "30", "20", "10", "5"}
    Private mbAdjust As Boolean
    Private mfFontHeight As Single
    Private mfCurrentAllocation As Single

    ''' <summary>
    ''' Zero or less draws no used band.
    ''' </summary>
    Private mfAllocatedY As Single
    ''' <summary>The percent already allocated, which the used band shows.</summary>
    Private mfAllocated As Single

    Private mfFontPadding As Single
    Private mfPercentOffset As Single
#End Region


    ''' <summary>
    ''' Raised on every drag move, not once on release.
    ''' </summary>
    Friend Event OnAllocationChanged(ByVal fCurrentAllocation As Single)
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub ctlAllocationAdjuster_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Const sPROCEDURE_NAME As String = "ctlAllocationAdjuster_MouseDown"
        Dim sProcName As String
        sProcName = String.Empty

        Try

            'not a left press, do nothing
            If Not (e.Button = System.Windows.Forms.MouseButtons.Left) Then Exit Sub

            'if y is outside the bounds of us... then just get outta town.
            If (e.Y > Me.Height) Or (e.Y < 0) Then Exit Sub

            'if x , y exists within the thumb return true for move
            mbAdjust = (e.X >= mtThumb.aoPoints(0).X And e.X <= mtThumb.aoPoints(1).X) And (e.Y >= mtThumb.aoPoints(1).Y And e.Y <= mtThumb.aoPoints(2).Y)

        Catch excep As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sProcName)

            ' Only exceptions the filter accepts are logged here; the rest propagate.
            DravoNo.modOTError.LogError(excep, Err.Number, Err.Description, excep.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, True)

        Finally

        End Try

    End Sub

    Private Sub ctlAllocationAdjuster_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Const sPROCEDURE_NAME As String = "ctlAllocationAdjuster_MouseUp"
        Dim sProcName As String
        sProcName = String.Empty

        Try

            'set move flag to false if we are leaving the mouse up
            mbAdjust = False

        Catch excep As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sProcName)

            DravoNo.modOTError.LogError(excep, Err.Number, Err.Description, excep.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, True)

        Finally

        End Try

    End Sub

    Private Sub ctlAllocationAdjuster_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Const sPROCEDURE_NAME As String = "ctlAllocationAdjuster_MouseMove"
        Dim sProcName As String
        sProcName = String.Empty

        Try

            'not a left press, do nothing
            If Not (e.Button = System.Windows.Forms.MouseButtons.Left) Then Exit Sub

            'if y is outside the bounds of us... then just get outta town.
            If (e.Y > Me.Height) Or (e.Y < 0) Then Exit Sub

            ' mbAdjust is set only by a left press inside the thumb's box and cleared on release,
            ' so moving without grabbing the thumb changes nothing.
            If mbAdjust Then

                'move y and recalc
                mtThumb.aoPoints(0).Y = e.Y
                mtThumb.aoPoints(1).Y = mtThumb.aoPoints(0).Y - Y_OFFSET
                mtThumb.aoPoints(2).Y = mtThumb.aoPoints(0).Y + Y_OFFSET

                'set current allocation along with the percent
                'this value will be returned to the parent control 
                'via the property when we raise the on allocation 
                'changed event

                mfCurrentAllocation = (Me.Height - mtThumb.aoPoints(0).Y) * mfPercentOffset
                ' Worked example: Height 126 with the thumb tip at Y 26 gives 100 px ×
                ' mfPercentOffset. Y is limited to 0..Height, so the value runs from 0 to Height ×
                ' mfPercentOffset.
                RaiseEvent OnAllocationChanged(mfCurrentAllocation)

                'redraw the control to show the latest change
                Me.Invalidate()

            End If

        Catch excep As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sProcName)

            DravoNo.modOTError.LogError(excep, Err.Number, Err.Description, excep.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, True)

        Finally

        End Try

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Const sPROCEDURE_NAME As String = "OnPaint"
        Dim sProcName As String
        sProcName = String.Empty

        Try

            ' One brush and one pen serve every step, and each helper sets its own color first;
            ' labels are drawn after the bands so the text stays on top.
            Dim oFillBrush As New System.Drawing.SolidBrush(System.Drawing.Color.White)
            Dim oPen As New System.Drawing.Pen(System.Drawing.Color.Black)

            e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
            e.Graphics.Clear(System.Drawing.Color.White)

            'draw percents and lines
            DrawAllocation(e.Graphics, oPen, oFillBrush)

            'draw thumb
            DrawThumb(e.Graphics, oPen, oFillBrush)

            'draw labels
            DrawLabels(e.Graphics, oFillBrush)

            'draw border
            oPen.Color = System.Drawing.Color.Black
            ' Width - 1 and Height - 1 keep the outline's right and bottom edges inside the client
            ' area.
            e.Graphics.DrawRectangle(oPen, New System.Drawing.Rectangle(0, 0, Me.Width - 1, Me.Height - 1))
            oPen.Dispose()

            'dispose of of stuff now
            oFillBrush.Dispose()

        Catch excep As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sProcName)

            DravoNo.modOTError.LogError(excep, Err.Number, Err.Description, excep.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcName, True)

        Finally

        End Try
    End Sub

    Protected Overrides Sub TranslateForm()
    End Sub

    Private Sub DrawAllocation(ByVal oGraphics As System.Drawing.Graphics, ByVal oPen As System.Drawing.Pen, ByVal oFillBrush As System.Drawing.SolidBrush)
        'draw allocated part of the control
        If mfAllocatedY > 0 Then

            oFillBrush.Color = System.Drawing.Color.Tomato
            oGraphics.FillRectangle(oFillBrush, 0.0F, 0.0F, CSng(Me.Width), mfAllocatedY)
            oGraphics.DrawLine(oPen, 0.0F, mfAllocatedY, CSng(Me.Width), mfAllocatedY)

        End If

        'draw free space in the control
        oFillBrush.Color = System.Drawing.Color.LimeGreen
        ' The free band runs from the thumb tip down to the bottom edge. It is drawn after the
        ' used band, so green covers any overlap.
        oGraphics.FillRectangle(oFillBrush, 0.0F, mtThumb.aoPoints(0).Y, CSng(Me.Width), Me.Height - mtThumb.aoPoints(0).Y)

    End Sub

    Private Sub DrawThumb(ByVal oGraphics As System.Drawing.Graphics, ByVal oPen As System.Drawing.Pen, ByVal oFillBrush As System.Drawing.SolidBrush)
        'the thumb is the triangle from its tip at the allocation to the grab box's corners
        oFillBrush.Color = System.Drawing.Color.SteelBlue
        oGraphics.FillPolygon(oFillBrush, mtThumb.aoPoints)
        oPen.Color = System.Drawing.Color.Black
        oGraphics.DrawPolygon(oPen, mtThumb.aoPoints)
    End Sub

    Private Sub DrawLabels(ByVal oGraphics As System.Drawing.Graphics, ByVal oFillBrush As System.Drawing.SolidBrush)
        Dim iCounter As Integer

        'set pen color then loop through draw string for the labels
        oFillBrush.Color = System.Drawing.Color.Black
        For iCounter = 0 To masLabels.Length - 1
            ' Row i sits at i × (mfFontHeight + mfFontPadding). With a height of 8 and padding of
            ' 3, "5" (i = 10) lands at Y 110.
            oGraphics.DrawString(masLabels(iCounter), Me.Font, oFillBrush, 0, mfFontHeight * iCounter + (mfFontPadding * iCounter))
        Next

    End Sub

    ''' <summary>
    ''' Shows the allocation fCurrentAllocation (a percent) on the thumb and the part fAllocated
    ''' (a percent) already taken as the used band at the top.
    ''' </summary>
    Friend Sub Initialize(ByVal fCurrentAllocation As Single, ByVal fAllocated As Single)
        mfCurrentAllocation = Math.Max(0, Math.Min(100, fCurrentAllocation))
        mfAllocated = Math.Max(0, Math.Min(100, fAllocated))
        SetLayout()
    End Sub

    ''' <summary>
    ''' The scale fills the height: the labels 100 (top) to 5 (bottom) evenly spaced, a percent for
    ''' each 1 / mfPercentOffset pixels up from the bottom; the thumb's tip at the allocation.
    ''' </summary>
    Private Sub SetLayout()
        Dim fY As Single
        If Me.Height <= 0 Then Exit Sub
        mfFontHeight = Me.Font.GetHeight()
        mfFontPadding = Math.Max(0, (Me.Height - masLabels.Length * mfFontHeight) / (masLabels.Length - 1))
        mfPercentOffset = 100.0F / Me.Height
        mfAllocatedY = mfAllocated / mfPercentOffset
        fY = Me.Height - mfCurrentAllocation / mfPercentOffset
        mtThumb.aoPoints = New System.Drawing.PointF() {New System.Drawing.PointF(Me.Width / 2.0F, fY), _
                                                      New System.Drawing.PointF(Me.Width - 1, fY - Y_OFFSET), _
                                                      New System.Drawing.PointF(Me.Width - 1, fY + Y_OFFSET)}
        Me.Invalidate()
    End Sub

    Private Sub ctlAllocationAdjuster_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetLayout()
    End Sub

#Region "Properties"
    Friend ReadOnly Property CurrentAllocation() As Single
        Get
            Return mfCurrentAllocation
        End Get
    End Property
#End Region

#Region "Types"
    Private Structure TypeThumb
        Friend aoPoints() As System.Drawing.PointF
    End Structure
#End Region
End Class
