' Keeps a history of sensor samples received from a network drop and draws them as a sweeping
' strip chart, with a signal strip, a bargraph strip and an output/detect strip above a time
' scale. Each incoming sample goes through AddSample into the live history; while live, PlotSample
' draws the segment from the previous sample both on screen and into a cached bitmap that Paint
' copies back. Pausing copies the history into a snapshot, and Zoom or ReplayOffset then picks a
' window of that snapshot, which RestartGraph replots through ReplotSamples onto a fresh bitmap.
' LayoutGraph fills the strip rectangles that every Graph* coordinate function reads, so layout
' has to happen before any drawing. Each zoom change pushes the state it replaces onto a stack
' that ZoomUndo pops.
Imports SensorNetwork

Public Class SensorGraph
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Declared WithEvents so the SampleUpdated and SettingsChanged handlers further down attach to
    ''' whichever drop NetworkDrop assigns.
    ''' </summary>
    Protected WithEvents _drop As SensorDrop
    Protected WithEvents mPrintDocument As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Seconds spanned by the full plot width. Zoom keeps it between MinDuration and MaxDuration.
    ''' </summary>
    Protected mGraphDuration As Double
    Protected mPaused, mPlotEnabled, mShowSweep, mShowSignal, mShowBargraph, mShowOutput, mShowDetect As Boolean
    Protected mTriggered As Boolean
    ''' <summary>
    ''' Timestamp mapped to the left edge of the plot. -1 means no sweep has started, so the next
    ''' PlotSample call only records its sample and draws nothing.
    ''' </summary>
    Protected mStartTime As Long
    ''' <summary>
    ''' Start point of the next segment. It is replaced after every plotted sample, and on a wrap it
    ''' is rebuilt at the new start time.
    ''' </summary>
    Protected mLastSample As BelterioSample
    ''' <summary>
    ''' Top of the signal range. GraphSignal's log scale maps this value to the top of the signal
    ''' strip.
    ''' </summary>
    Protected mSignalMax As UShort
    Protected mTimeScaleRect, mSignalRect, mBargraphRect, mOutputRect, mPlotAreaRect As System.Drawing.Rectangle
    ''' <summary>
    ''' Cached drawing of the whole graph. PlotGraphics creates it lazily, RestartGraph disposes it,
    ''' and Paint copies it to the screen.
    ''' </summary>
    Protected mPlotImage As Bitmap
    Protected mPlotGraphics As System.Drawing.Graphics
    Protected mMinimizedSize As System.Drawing.Size
    ''' <summary>
    ''' All these sizes are in control pixels and are multiplied by mLayoutScale wherever they are
    ''' used.
    ''' </summary>
    Protected Const ScaleLablesWidth As Integer = 40, GraphRightPadding As Integer = 5, GraphVerticalPadding As Integer = 2, GraphTimeScaleHeight As Integer = 20, GraphVerticalMargin As Integer = 10
    ''' <summary>
    ''' Ratio of the drawing size to the control size, per axis. It is (1,1) on screen and larger
    ''' when LayoutGraph is given a larger size.
    ''' </summary>
    Protected mLayoutScale As System.Drawing.PointF
    ''' <summary>
    ''' A threshold of -1 is not drawn. _Setpoint is the signal value at the middle of the signal
    ''' strip, and _MidScale sets how far the linear part of GraphSignal reaches on either side of
    ''' it.
    ''' </summary>
    Protected mThresholds() As Integer, _Setpoint, _MidScale As Integer : Protected _Colors As New GraphColors
    Public Enum DrawModes As Integer
        Dot = 0
        Linear = 1
        Stepwise = 2
    End Enum
    ''' <summary>
    ''' Any value other than these two is taken as an absolute sample timestamp for the left edge of
    ''' the replay window.
    ''' </summary>
    Public Enum ReplayOffsetValue As Long
        EndOfData = -1
        StartOfData = 0
    End Enum
    Public Event DurationChanged(ByVal sender As Object, ByVal e As DurationChangedEventArgs)
    Public Event ReplayOccured(ByVal sender As Object, ByVal e As ReplayOccuredEventArgs)
    Public Event PauseChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ZoomUndoChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Limits, in seconds, that Zoom clips every requested duration to.
    ''' </summary>
    Protected Const MinDuration As Double = 0.05, MaxDuration As Double = 3600.0
    ''' <summary>
    ''' Stored in screen coordinates, because DrawReversibleFrame draws on the screen rather than on
    ''' the control.
    ''' </summary>
    Protected mSelectedArea As System.Drawing.Rectangle
    Protected Const SelectedAreaStyle As FrameStyle = FrameStyle.Dashed
    Private _DrawMode As DrawModes
    ''' <summary>
    ''' mSamples always receives new samples. mSnapshotSamples is the frozen copy that is replayed
    ''' while paused.
    ''' </summary>
    Protected mSamples As BelterioSampleHistory
    Protected mSnapshotSamples As BelterioSampleHistory
    ''' <summary>
    ''' Either a ReplayOffsetValue or an absolute timestamp. Outside pause, Zoom always resets it to
    ''' EndOfData.
    ''' </summary>
    Protected mReplayOffset As Long
    ''' <summary>
    ''' Each entry is the offset and duration that a Zoom replaced, so popping an entry restores the
    ''' previous view.
    ''' </summary>
    Protected mZoomHistory As New Stack(Of ZoomHistoryItem)
    Protected Class ZoomHistoryItem
        Public offset As Long
        Public duration As Double
        Public Sub New(ByVal offset As Long, ByVal duration As Double)
            Me.offset = offset
            Me.duration = duration
        End Sub
    End Class
    Public Sub New()
        InitializeComponent()
        mSamples = New BelterioSampleHistory
        mSnapshotSamples = New BelterioSampleHistory
        ' One slot per threshold pen, starting at -1 so no threshold lines appear until
        ' SetThresholds or ResetSettings supplies values.
        mThresholds = New Integer() {-1, -1, -1, -1}
        mSignalMax = 4095
        ' Fallback size for the layout and the bitmap when the control has a zero width or height.
        mMinimizedSize = New System.Drawing.Size(150, 150)
        mLayoutScale = New System.Drawing.PointF(1, 1)
        ' No sweep yet, and the live view follows the newest data.
        mStartTime = -1
        mReplayOffset = ReplayOffsetValue.EndOfData
        mGraphDuration = 5
        ' The program has no view menu, so the strips, the sweep and plotting start on.
        mShowSignal = True
        mShowBargraph = True
        mShowOutput = True
        mShowSweep = True
        mPlotEnabled = True
        ' A mid-scale setpoint keeps GraphSignal finite until ResetSettings reads the sensor's.
        _Setpoint = 2048
        _MidScale = 512
    End Sub

    ''' <summary>
    ''' Lays the strips out for a drawing of the given size. At the control's own size the scale
    ''' is 1; a larger size, such as a printed page, scales the margins and labels up. The signal
    ''' strip gets four shares of the height and the bargraph and output strips one each; a
    ''' hidden strip gets no room.
    ''' </summary>
    Protected Overridable Sub LayoutGraph(ByVal size As System.Drawing.Size)
        ' A minimised control lays out at the size its bitmap falls back to.
        If size.Width = 0 Or size.Height = 0 Then size = mMinimizedSize
        If Me.Width > 0 And Me.Height > 0 Then
            ' Example: a control of 400x300 laid out for an 800x600 page gives a scale of (2,2),
            ' so the margin becomes 20 and the label column becomes 80 pixels wide. With a
            ' zero-sized control the previous scale is kept.
            mLayoutScale = New System.Drawing.PointF(CSng(size.Width / Me.Width), CSng(size.Height / Me.Height))
        End If
        Dim margin As Integer = CInt(GraphVerticalMargin * mLayoutScale.Y)
        ' The plot area leaves the scaled label column on the left, padding on the right, a margin
        ' at the top and the time scale strip at the bottom.
        mPlotAreaRect = Rectangle.FromLTRB(CInt(ScaleLablesWidth * mLayoutScale.X), margin,
                                           size.Width - CInt(GraphRightPadding * mLayoutScale.X),
                                           size.Height - CInt(GraphTimeScaleHeight * mLayoutScale.Y))
        mTimeScaleRect = New Rectangle(mPlotAreaRect.Left, mPlotAreaRect.Bottom, mPlotAreaRect.Width, CInt(GraphTimeScaleHeight * mLayoutScale.Y))

        Dim shares() As Integer = {If(mShowSignal, 4, 0), If(mShowBargraph, 1, 0), If(mShowOutput, 1, 0)}
        Dim strips As Integer = shares.Count(Function(s) s > 0)
        ' Height per share after subtracting one margin between each pair of visible strips.
        ' Example: a plot height of 200, a margin of 10 and all three strips visible give (200 -
        ' 20) / 6 = 30, so the signal strip gets 120 and the other two strips get 30 each.
        Dim unit As Double = (mPlotAreaRect.Height - margin * Math.Max(strips - 1, 0)) / Math.Max(shares.Sum(), 1)
        Dim rects(2) As Rectangle
        Dim top As Integer = mPlotAreaRect.Top
        For i As Integer = 0 To 2
            ' Hidden strips keep the plot width, which GraphTime reads from the signal strip.
            rects(i) = New Rectangle(mPlotAreaRect.Left, top, mPlotAreaRect.Width, CInt(unit * shares(i)))
            ' A hidden strip has zero height and does not advance top, so the next visible strip
            ' starts where the hidden one would have.
            If shares(i) > 0 Then top = rects(i).Bottom + margin
        Next
        mSignalRect = rects(0)
        mBargraphRect = rects(1)
        mOutputRect = rects(2)
    End Sub
#Region "Public Interface"
    ''' <summary>
    ''' Holds the pens and brushes used for drawing. When UsePrintColors is set, the drawing
    ''' properties return fixed white, black and gray tools in place of the configured colours,
    ''' except for TextBrush, which is never switched.
    ''' </summary>
    Public Class GraphColors
        Protected _BackgroundBrush As Brush = Brushes.Black
        Protected _SignalPen As Pen = Pens.White
        Protected _OutputPen As Pen = Pens.Crimson
        Protected _DetectPen As Pen = Pens.Cyan
        Protected _ThresholdPens() As Pen = {Pens.LightGreen, Pens.Red, Pens.Yellow, Pens.Blue}
        Protected _SweepPen As Pen = Pens.Crimson
        Protected _TextBrush As Brush = Brushes.Black
        Protected _UsePrintColors As Boolean = False
        Friend Property UsePrintColors() As Boolean
            Get
                Return _UsePrintColors
            End Get
            Set(ByVal value As Boolean)
                _UsePrintColors = value
            End Set
        End Property
        Friend ReadOnly Property BackgroundBrush() As Brush
            Get
                If _UsePrintColors Then
                    Return Brushes.White
                Else
                    Return _BackgroundBrush
                End If
            End Get
        End Property
        Property BackgroundColor() As System.Drawing.Color
            Get
                ' The cast works for both the default brush and any brush set through this
                ' property, since both are solid brushes.
                Return CType(_BackgroundBrush, SolidBrush).Color
            End Get
            Set(ByVal value As System.Drawing.Color)
                _BackgroundBrush = New SolidBrush(value)
            End Set
        End Property
        Friend ReadOnly Property TextBrush() As Brush
            Get
                Return _TextBrush
            End Get
        End Property
        Property TextColor() As Color
            Get
                Return CType(_TextBrush, SolidBrush).Color
            End Get
            Set(ByVal value As Color)
                _TextBrush = New SolidBrush(value)
            End Set
        End Property
        ''' <summary>
        ''' Default property, so _Colors(t) gives the pen for threshold slot t, 0 to 3, matching
        ''' mThresholds.
        ''' </summary>
        Friend Default ReadOnly Property ThresholdPen(ByVal t As Integer) As Pen
            Get
                If _UsePrintColors Then
                    Return Pens.Gray
                Else
                    Return _ThresholdPens(t)
                End If
            End Get
        End Property
        ''' <summary>
        ''' Replaces only the pen in slot t. Its print-mode gray is unaffected.
        ''' </summary>
        Property ThesholdColor(ByVal t As Integer) As Color
            Get
                Return _ThresholdPens(t).Color
            End Get
            Set(ByVal value As Color)
                _ThresholdPens(t) = New Pen(value)
            End Set
        End Property
        Friend ReadOnly Property SweepPen() As Pen
            Get
                If _UsePrintColors Then
                    Return Pens.Gray
                Else
                    Return _SweepPen
                End If
            End Get
        End Property
        Property SweepColor() As Color
            Get
                Return _SweepPen.Color
            End Get
            Set(ByVal value As Color)
                _SweepPen = New Pen(value)
            End Set
        End Property
        Friend ReadOnly Property SignalPen() As Pen
            Get
                If _UsePrintColors Then
                    Return Pens.Black
                Else
                    Return _SignalPen
                End If
            End Get
        End Property
        Property SignalColor() As Color
            Get
                Return _SignalPen.Color
            End Get
            Set(ByVal value As Color)
                _SignalPen = New Pen(value)
            End Set
        End Property
        Friend ReadOnly Property OutputPen() As Pen
            Get
                If _UsePrintColors Then
                    Return Pens.Black
                Else
                    Return _OutputPen
                End If
            End Get
        End Property
        Property OutputColor() As Color
            Get
                Return _OutputPen.Color
            End Get
            Set(ByVal value As Color)
                _OutputPen = New Pen(value)
            End Set
        End Property
        Friend ReadOnly Property DetectPen() As Pen
            Get
                If _UsePrintColors Then
                    Return Pens.Gray
                Else
                    Return _DetectPen
                End If
            End Get
        End Property
        Property DetectColor() As Color
            Get
                Return _DetectPen.Color
            End Get
            Set(ByVal value As Color)
                _DetectPen = New Pen(value)
            End Set
        End Property
    End Class
    Public Property NetworkDrop() As SensorDrop
        Get
            Return _drop
        End Get
        Set(ByVal value As SensorDrop)
            _drop = value
        End Set
    End Property
    Public Property [DrawMode]() As DrawModes
        Get
            Return _DrawMode
        End Get
        Set(ByVal value As DrawModes)
            _DrawMode = value
        End Set
    End Property
    Public ReadOnly Property Colors() As GraphColors
        Get
            Return _Colors
        End Get
    End Property
    ''' <summary>
    ''' Lazily builds the bitmap at the control size, or at mMinimizedSize when the control has a
    ''' zero dimension. It clears the bitmap to BackColor and paints the strip backgrounds and
    ''' labels, so every rebuilt bitmap starts as an empty grid.
    ''' </summary>
    Protected Overridable ReadOnly Property PlotGraphics() As Graphics
        Get
            If Me.mPlotGraphics Is Nothing Then
                If (Me.mPlotImage Is Nothing) Then
                    If Me.Width = 0 Or Me.Height = 0 Then
                        Me.mPlotImage = New Bitmap(Me.mMinimizedSize.Width, Me.mMinimizedSize.Height)
                    Else
                        Me.mPlotImage = New Bitmap(Me.Width, Me.Height)
                    End If
                End If
                Me.mPlotGraphics = System.Drawing.Graphics.FromImage(Me.mPlotImage)
                Me.mPlotGraphics.Clear(Me.BackColor)
                DrawBackgroundImage(Me.mPlotGraphics)
            End If
            Return Me.mPlotGraphics
        End Get
    End Property
    ''' <summary>
    ''' While paused, callers see the frozen snapshot, so samples that keep arriving do not change
    ''' what is being replayed.
    ''' </summary>
    Public ReadOnly Property Samples() As BelterioSampleHistory
        Get
            If mPaused Then
                Return mSnapshotSamples
            Else
                Return mSamples
            End If

        End Get
    End Property

    ''' <summary>
    ''' Created on first use with landscape pages, high resolution and margins of 50, in the
    ''' hundredths of an inch that Margins uses. The same document is then returned on every later
    ''' call.
    ''' </summary>
    Public ReadOnly Property PrintDocument() As System.Drawing.Printing.PrintDocument
        Get
            If mPrintDocument Is Nothing Then
                mPrintDocument = New System.Drawing.Printing.PrintDocument()
                With mPrintDocument
                    With .DefaultPageSettings
                        .Landscape = True
                        .PrinterResolution.Kind = Printing.PrinterResolutionKind.High
                        .Margins = New Printing.Margins(50, 50, 50, 50)
                    End With
                    .DocumentName = "Belterio Graph"
                End With
            End If
            Return mPrintDocument
        End Get
    End Property

    ''' <summary>
    ''' Setting the duration goes through Zoom, so it is clipped, recorded for undo and announced
    ''' like any other zoom, and the current offset is kept.
    ''' </summary>
    Public Property GraphDuration() As Double
        Get
            Return mGraphDuration
        End Get
        Set(ByVal value As Double)
            If value <> mGraphDuration Then
                Zoom(mReplayOffset, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting the offset goes through Zoom as well, so outside pause it is forced back to
    ''' EndOfData.
    ''' </summary>
    Public Property ReplayOffset() As Long
        Get
            Return mReplayOffset
        End Get
        Set(ByVal value As Long)
            If value <> mReplayOffset Then
                Zoom(value, mGraphDuration)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the timestamp at the left edge of the replayed window, or 0 when live or when the
    ''' snapshot is empty. For EndOfData it takes the first sample of the range that
    ''' GetTimestampRange gives for the last timestamp and a negative duration.
    ''' </summary>
    Public ReadOnly Property PlotStart() As Long
        Get
            If mPaused And mSnapshotSamples.Count > 0 Then
                Select Case mReplayOffset
                    Case ReplayOffsetValue.StartOfData : Return mSnapshotSamples(0).TimeStamp
                    Case ReplayOffsetValue.EndOfData : Return mSnapshotSamples.GetTimestampRange(mSnapshotSamples(mSnapshotSamples.Count - 1).TimeStamp, -mGraphDuration)(0).TimeStamp
                    Case Else : Return mReplayOffset
                End Select
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Called before a change is applied, so the pushed entry holds the view being left.
    ''' </summary>
    Private Sub ZoomHistorySave()
        mZoomHistory.Push(New ZoomHistoryItem(mReplayOffset, mGraphDuration))
        OnZoomUndoChanged(EventArgs.Empty)
    End Sub

    Protected Overridable Sub OnZoomUndoChanged(ByVal e As EventArgs)
        RaiseEvent ZoomUndoChanged(Me, e)
    End Sub

    Public Sub ZoomUndo()
        ' With an empty stack, nothing happens and no event is raised.
        If mZoomHistory.Count > 0 Then
            ' the last item is the save state which is if the user pressed zoom
            ' in lieu of
            Dim ZoomHistoryItem = mZoomHistory.Pop
            Dim SavedCount As Integer = mZoomHistory.Count
            ' When Zoom changes the view it pushes the state it replaces. The second Pop below
            ' discards that entry so an undo is not itself recorded as a zoom; a Zoom that
            ' changes nothing pushes none.
            Zoom(ZoomHistoryItem.offset, ZoomHistoryItem.duration)
            If mZoomHistory.Count > SavedCount Then mZoomHistory.Pop()
            OnZoomUndoChanged(EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Raises ZoomUndoChanged only when there was something to clear.
    ''' </summary>
    Public Sub ZoomUndoClear()
        If mZoomHistory.Count <> 0 Then
            mZoomHistory.Clear()
            OnZoomUndoChanged(EventArgs.Empty)
        End If
    End Sub

    Public ReadOnly Property ZoomUndoCount() As Integer
        Get
            Return mZoomHistory.Count
        End Get
    End Property

    ''' <summary>
    ''' Clips the duration, validates the offset against the snapshot, records the old view when
    ''' anything changes, then applies the new view and replots. DurationChanged is raised only when
    ''' the duration actually changed.
    ''' </summary>
    Public Overridable Sub Zoom(ByVal offset As Long, ByVal duration As Double)
        ' clip duration
        duration = Math.Ceiling(duration * 1000) / 1000
        If duration < MinDuration Then duration = MinDuration
        If duration > MaxDuration Then duration = MaxDuration

        ' An explicit offset only has meaning while paused with a snapshot to index into.
        If mPaused And mSnapshotSamples.Count > 0 Then
            ' validate offset
            Select Case offset
                ' The two sentinel values pass through unchanged.
                Case ReplayOffsetValue.StartOfData
                Case ReplayOffsetValue.EndOfData
                Case Else
                    ' clip offset
                    If offset = mReplayOffset And duration <> mGraphDuration Then
                        ' scale the offset to the new duartion to maintain center
                        offset += (mGraphDuration - duration) * BelterioSample.TimeStampPerSecond / 2.0
                    End If
                    ' An offset at or before the first sample becomes StartOfData.
                    If offset <= mSnapshotSamples(0).TimeStamp Then
                        offset = ReplayOffsetValue.StartOfData
                    End If
                    ' If the window reaches the last sample, the offset becomes EndOfData so the
                    ' window follows the tail. Because of the Math.Max, a StartOfData window that
                    ' already covers all the data is also turned into EndOfData.
                    If Math.Max(offset, mSnapshotSamples(0).TimeStamp) + duration * BelterioSample.TimeStampPerSecond >= mSnapshotSamples(mSnapshotSamples.Count - 1).TimeStamp Then
                        offset = ReplayOffsetValue.EndOfData
                    End If
            End Select
        Else
            ' not paused (or no samples) replay offet requires pause or 
            ' samples to make sense so default to start of available data
            offset = ReplayOffsetValue.EndOfData
        End If

        ' push a multi-push event if this zoom will not zoom 
        ' otherwise we will have multiple entries with the same values.,
        If duration <> mGraphDuration Or offset <> mReplayOffset Then
            ZoomHistorySave()
        End If

        ' apply change.
        If duration <> mGraphDuration Then
            mGraphDuration = duration
            mReplayOffset = offset
            RestartGraph()
            OnDurationChanged(New DurationChangedEventArgs(mGraphDuration))
        ElseIf offset <> mReplayOffset Then
            mReplayOffset = offset
            RestartGraph()
        End If
    End Sub

    ''' <summary>
    ''' Drops the cached bitmap and resets mStartTime, so the next drawing starts a new sweep at the
    ''' left edge. The Graphics is disposed before the Image it was made from.
    ''' </summary>
    Protected Overridable Sub RestartGraph()
        If Not Me.mPlotGraphics Is Nothing Then Me.mPlotGraphics.Dispose()
        Me.mPlotGraphics = Nothing
        If Not Me.mPlotImage Is Nothing Then Me.mPlotImage.Dispose()
        Me.mPlotImage = Nothing
        Me.mStartTime = -1
        ' Refresh repaints at once, and Paint rebuilds an empty bitmap through PlotGraphics.
        Me.Refresh()

        ' only replot immediately if paused (can render collection from buffer)
        If mPaused And mPlotEnabled Then
            Dim oldCursor As System.Windows.Forms.Cursor = Me.Cursor
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            ' While live, the graph refills from incoming samples instead, so a replot is needed
            ' only while paused.
            ReplotSamples(Me.PlotGraphics)
            Me.Cursor = oldCursor
            Me.Invalidate()
        End If
    End Sub

    Protected Overridable Sub OnDurationChanged(ByVal e As DurationChangedEventArgs)
        RaiseEvent DurationChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Pausing copies the live history into a new snapshot, so replay does not change as new
    ''' samples arrive. Resuming sets the offset to EndOfData directly, bypassing Zoom, so no undo
    ''' entry is made. PauseChanged is raised only after the graph has restarted.
    ''' </summary>
    Public Overridable Property Paused() As Boolean
        Get
            Return Me.mPaused
        End Get
        Set(ByVal value As Boolean)
            If Me.mPaused <> value Then
                Me.mPaused = value
                If Me.mPaused Then
                    ' Built from mSamples so that later additions to mSamples do not reach the
                    ' replayed data.
                    mSnapshotSamples = New BelterioSampleHistory(mSamples)
                    RestartGraph()
                    RaiseEvent PauseChanged(Me, EventArgs.Empty)
                Else
                    mReplayOffset = ReplayOffsetValue.EndOfData
                    RestartGraph()
                    RaiseEvent PauseChanged(Me, EventArgs.Empty)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Disabling only stops AddSample from drawing and leaves the current picture in place.
    ''' Enabling while live starts a fresh sweep.
    ''' </summary>
    Public Property PlotEnabled() As Boolean
        Get
            Return Me.mPlotEnabled
        End Get
        Set(ByVal value As Boolean)
            Me.mPlotEnabled = value
            If Not Me.mPaused And Me.mPlotEnabled Then
                RestartGraph()
            End If
        End Set
    End Property
    ''' <summary>
    ''' No relayout is needed, because the marker is drawn per segment and takes effect with the
    ''' next sample.
    ''' </summary>
    Public Property ShowSweep() As Boolean
        Get
            Return Me.mShowSweep
        End Get
        Set(ByVal value As Boolean)
            Me.mShowSweep = value
        End Set
    End Property
    ''' <summary>
    ''' PerformLayout raises Layout, which recomputes the strip sizes and restarts the graph.
    ''' </summary>
    Public Property ShowSignal() As Boolean
        Get
            Return Me.mShowSignal
        End Get
        Set(ByVal value As Boolean)
            Me.mShowSignal = value
            PerformLayout()
        End Set
    End Property
    Public Property ShowBargraph() As Boolean
        Get
            Return Me.mShowBargraph
        End Get
        Set(ByVal value As Boolean)
            Me.mShowBargraph = value
            PerformLayout()
        End Set
    End Property
    Public Property ShowOutput() As Boolean
        Get
            Return Me.mShowOutput
        End Get
        Set(ByVal value As Boolean)
            Me.mShowOutput = value
            PerformLayout()
        End Set
    End Property
    ''' <summary>
    ''' Detect shares the output strip, so the relayout only redraws the labels and restarts the
    ''' graph.
    ''' </summary>
    Public Property ShowDetect() As Boolean
        Get
            Return Me.mShowDetect
        End Get
        Set(ByVal value As Boolean)
            Me.mShowDetect = value
            PerformLayout()
        End Set
    End Property
    ''' <summary>
    ''' Read only by the on-screen PlotSample, which then starts each sweep at a falling edge of
    ''' Output.
    ''' </summary>
    Public Property Triggered() As Boolean
        Get
            Return Me.mTriggered
        End Get
        Set(ByVal value As Boolean)
            Me.mTriggered = value
        End Set
    End Property
#Region "Thresholds"
    ''' <summary>
    ''' The values are on the same scale as the signal. Lines are drawn per segment, so new values
    ''' show from the next plotted segment, or at once on a paused replot.
    ''' </summary>
    Public Sub SetThresholds(ByVal ThresholdA As Integer, ByVal ThresholdB As Integer, ByVal ThresholdC As Integer, ByVal ThresholdD As Integer)
        mThresholds(0) = ThresholdA
        mThresholds(1) = ThresholdB
        mThresholds(2) = ThresholdC
        mThresholds(3) = ThresholdD
    End Sub

    Public Sub ClearThresholds()
        mThresholds(0) = -1
        mThresholds(1) = -1
        mThresholds(2) = -1
        mThresholds(3) = -1
    End Sub

#End Region

    ''' <summary>
    ''' X,Y and Width, Height of the selected Area
    ''' </summary>
    Public Property SelectedArea() As System.Drawing.Rectangle
        Get
            Return mSelectedArea
        End Get
        Set(ByVal value As System.Drawing.Rectangle)
            ' DrawReversibleFrame inverts the screen, so drawing the same frame a second time
            ' removes it. Comparing with Nothing tests for the empty rectangle.
            If Not mSelectedArea = Nothing Then
                ' xor out old selection
                ControlPaint.DrawReversibleFrame(mSelectedArea, Me.BackColor, SelectedAreaStyle)
            End If
            ' Set return value to new intersection
            mSelectedArea = Rectangle.Intersect(value, Me.SelectableArea)
            If Not mSelectedArea = Nothing Then
                ' xor in  new selection
                ControlPaint.DrawReversibleFrame(mSelectedArea, Me.BackColor, SelectedAreaStyle)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The plot area converted to screen coordinates, the space in which the selection frame is
    ''' drawn.
    ''' </summary>
    Public ReadOnly Property SelectableArea() As Rectangle
        Get
            Return Me.RectangleToScreen(mPlotAreaRect)
        End Get
    End Property
#End Region
#Region "SensorGraph Events"
    ''' <summary>
    ''' Opaque together with AllPaintingInWmPaint stops the background being erased before Paint,
    ''' which covers the whole control with the bitmap anyway. Raising DurationChanged lets
    ''' listeners show the starting 5 s.
    ''' </summary>
    Protected Overridable Sub SensorGraph_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.Opaque, True)
        Me.OnDurationChanged(New SensorGraph.DurationChangedEventArgs(Me.mGraphDuration))
    End Sub
    ''' <summary>
    ''' Runs on resize and after every PerformLayout call in this class.
    ''' </summary>
    Protected Overridable Sub SensorGraph_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        LayoutGraph(Me.Size)
        ' Restart the graph because width/height may have changed.
        RestartGraph()
    End Sub

    Protected Overridable Sub SensorGraph_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Removes the inverted frame before the bitmap is copied over it and puts it back
        ' afterwards, so the frame survives the repaint.
        If Not Me.mSelectedArea.IsEmpty Then
            ControlPaint.DrawReversibleFrame(Me.mSelectedArea, Me.BackColor, SelectedAreaStyle)
        End If
        If Me.mPlotImage Is Nothing Then
            Dim pg As System.Drawing.Graphics
            ' Reading the property creates the bitmap when it is missing, so DrawImage always has
            ' an image.
            pg = Me.PlotGraphics
        End If
        e.Graphics.DrawImage(Me.mPlotImage, 0, 0)
        If Not Me.mSelectedArea.IsEmpty Then
            ControlPaint.DrawReversibleFrame(Me.mSelectedArea, Me.BackColor, SelectedAreaStyle)
        End If

    End Sub

    ''' <summary>
    ''' Fills each visible strip widened by the scaled padding above and below and by one pixel on
    ''' the right, so traces at the strip edges lie on the background colour.
    ''' </summary>
    Protected Overridable Sub DrawBackgroundImage(ByVal g As System.Drawing.Graphics)
        If mShowSignal Then
            g.FillRectangle(
                _Colors.BackgroundBrush,
                mSignalRect.X,
                mSignalRect.Y - CInt(GraphVerticalPadding * mLayoutScale.Y),
                mSignalRect.Width + 1,
                mSignalRect.Height + CInt(GraphVerticalPadding * mLayoutScale.Y * 2))
        End If
        If mShowBargraph Then
            g.FillRectangle(
                _Colors.BackgroundBrush,
                mBargraphRect.X,
                mBargraphRect.Y - CInt(GraphVerticalPadding * mLayoutScale.Y),
                mBargraphRect.Width + 1,
                mBargraphRect.Height + CInt(GraphVerticalPadding * mLayoutScale.Y * 2))
        End If
        If mShowOutput Then
            g.FillRectangle(
                _Colors.BackgroundBrush,
                mOutputRect.X,
                mOutputRect.Y - CInt(GraphVerticalPadding * mLayoutScale.Y),
                mOutputRect.Width + 1,
                mOutputRect.Height + CInt(GraphVerticalPadding * mLayoutScale.Y * 2))
        End If

        PaintTickMarksAndLables(g)
    End Sub

    ''' <summary>
    ''' Each label is drawn into a zero-height rectangle at the tick's y, right-aligned in the label
    ''' column and vertically centred, so its trailing dash points at the level it marks.
    ''' </summary>
    Protected Sub PaintTickMarksAndLables(ByVal g As System.Drawing.Graphics)
        Dim f As StringFormat
        f = New StringFormat
        f.LineAlignment = Drawing.StringAlignment.Center
        f.Alignment = Drawing.StringAlignment.Far

        Dim x As Rectangle
        If Me.mShowSignal Then
            ' draw hash marks along signal region
            Dim v As Integer
            ' The jumps give the sequence -100, -50, -25, 0, 25, 50, 100, 200, 400 percent of the
            ' setpoint.
            For sv As Integer = -100 To 400 Step 25
                If sv = -75 Then
                    sv = -50
                End If
                If sv = 75 Then
                    sv = 100
                End If
                If sv = 125 Then
                    sv = 200
                End If
                If sv = 225 Then
                    sv = 400
                End If
                ' signal relative to setpoint
                v = Me._Setpoint + CInt(sv / 100 * _Setpoint)
                If v <= 4095 Then ' can be less than zero when we start the 400% display less than null and moving up.
                    x = New Rectangle(0, GraphSignal(v), CInt(ScaleLablesWidth * Me.mLayoutScale.X), 0)
                    g.DrawString(sv.ToString + "-", Me.Font, Me._Colors.TextBrush, x, f)
                End If
            Next
        End If
        If Me.mShowBargraph Then
            ' Labels 0, 2, 4, 6, 8 and 10, at the bargraph scale used by GraphBargraph.
            For BargraphValue As Integer = 0 To 10 Step 2
                ' signal relative to setpoint
                x = New Rectangle(0, GraphBargraph(BargraphValue), CInt(ScaleLablesWidth * Me.mLayoutScale.X), 0)
                g.DrawString(BargraphValue.ToString + "-", Me.Font, Me._Colors.TextBrush, x, f)
            Next
        End If

        If Me.mShowOutput Then
            ' draw output/detect hashes
            x = New Rectangle(0, GraphOutput(True), CInt(ScaleLablesWidth * Me.mLayoutScale.X), 0)
            g.DrawString("1-", Me.Font, Me._Colors.TextBrush, x, f)
            x = New Rectangle(0, GraphOutput(False), CInt(ScaleLablesWidth * Me.mLayoutScale.X), 0)
            g.DrawString("0-", Me.Font, Me._Colors.TextBrush, x, f)
            If Me.mShowDetect Then
                x = New Rectangle(0, GraphDetect(True), CInt(ScaleLablesWidth * Me.mLayoutScale.X), 0)
                g.DrawString("-", Me.Font, Me._Colors.TextBrush, x, f)
            End If
        End If

        f.Alignment = StringAlignment.Center
        ' With every strip hidden, a message is shown in place of the time scale.
        If Not Me.mShowSignal And Not Me.mShowBargraph And Not Me.mShowOutput Then
            ' insufficient user notice
            g.DrawString("Please select a graph to display from the view menu.", Me.Font, Me._Colors.TextBrush, Me.mPlotAreaRect, f)
        Else
            ' Draw time scale

            Dim TimeStep As Double = 0.0
            Dim TimePlace As String = "f0"

            ' select a reasonable timescale
            Select Case mGraphDuration
                Case Is < MinDuration : TimeStep = 0.005 : TimePlace = "f3"
                Case Is < 0.1 : TimeStep = 0.01 : TimePlace = "f2"
                Case Is < 0.2 : TimeStep = 0.025 : TimePlace = "f3"
                Case Is < 0.5 : TimeStep = 0.05 : TimePlace = "f2"
                Case Is < 1 : TimeStep = 0.1 : TimePlace = "f1"
                Case Is < 2 : TimeStep = 0.25 : TimePlace = "f2"
                Case Is < 5 : TimeStep = 0.5 : TimePlace = "f1"
                Case Is < 10 : TimeStep = 1
                Case Is < 20 : TimeStep = 2
                Case Is < 50 : TimeStep = 5
                Case Is < 120 : TimeStep = 10
                Case Is < 300 : TimeStep = 30
                Case Is < 600 : TimeStep = 60
                Case Is < 1200 : TimeStep = 120
                Case Is < 3000 : TimeStep = 300
                Case Else : TimeStep = 600
            End Select
            Dim t As Double
            ' draw
            For t = TimeStep To mGraphDuration Step TimeStep
                x = New Rectangle(Me.GraphTimeScale(t), Me.mTimeScaleRect.Y - (Me.mTimeScaleRect.Height * 2 / 3), 0, Me.mTimeScaleRect.Height)
                g.DrawString("|", Me.Font, Me._Colors.TextBrush, x, f)
            Next

            For t = TimeStep To mGraphDuration Step TimeStep
                x = New Rectangle(Me.GraphTimeScale(t), Me.mTimeScaleRect.Y, 0, Me.mTimeScaleRect.Height)
                ' When the last step lands exactly on the duration, that label is right-aligned at
                ' the scale's right edge so it stays inside the control. This can only be the
                ' final pass, so the changed alignment does not affect any other label.
                If (t = mGraphDuration) Then
                    x.X = Me.mTimeScaleRect.Right - x.Width
                    f.Alignment = StringAlignment.Far
                End If
                g.DrawString(t.ToString(TimePlace), Me.Font, Me._Colors.TextBrush, x, f)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Maps a timestamp to x. Example: with a left edge of 40, a width of 400 and a 5 s duration, a
    ''' sample 2.5 s after mStartTime lands at 240. Samples beyond one window give x past Right,
    ''' which PlotSample checks for.
    ''' </summary>
    Protected Function GraphTime(ByVal TimeStamp As Long) As Integer
        Return ((TimeStamp - mStartTime) / BelterioSample.TimeStampPerSecond / mGraphDuration * mSignalRect.Width) + mSignalRect.Left
    End Function

    ''' <summary>
    ''' Same mapping as GraphTime, but from seconds into the window rather than from a timestamp.
    ''' </summary>
    Protected Function GraphTimeScale(ByVal ScaleTime As Double) As Integer
        Return ScaleTime / mGraphDuration * mSignalRect.Width + mSignalRect.Left
    End Function

    ''' <summary>
    ''' Inverse of GraphTimeScale, clamped to 0 and the duration. Example: a left edge of 40, a
    ''' width of 400 and 5 s give 1.25 s at X = 140.
    ''' </summary>
    Public Function GraphTimeAtX(ByVal X As Integer) As Double
        Dim ret As Double = (X - mSignalRect.Left) * mGraphDuration / mSignalRect.Width
        If X < mSignalRect.Left Then
            ret = 0
        End If
        If X > mSignalRect.Right Then
            ret = mGraphDuration
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Returns a y in the signal strip. Within ±_MidScale of the setpoint the scale is linear, with
    ''' the setpoint at mid-height and the ends at one and three quarters of the height. Beyond that
    ''' a log scale takes over, so that mSignalMax reaches the top and 0 reaches the bottom.
    ''' </summary>
    Protected Function GraphSignal(ByVal Signal As Double) As Integer
        Dim v As Double

        ' calc percent of scale and out of limits
        v = (Signal - _Setpoint) / (_MidScale * 4) + 0.5

        'log scale above setpoint
        If Signal > _Setpoint + _MidScale Then
            ' The log base is chosen so mSignalMax gives exactly 1. With the values above, 4095
            ' maps to the top, where the linear formula alone would give about 1.5. Min keeps the
            ' lower of the two results.
            v = Math.Min(v, Math.Log(Signal - _Setpoint - _MidScale + 1, mSignalMax - _Setpoint - _MidScale + 1) * 0.25 + 0.75)
        End If


        'log scale below setpoint
        If Signal < _Setpoint - _MidScale Then
            'done relative to _Setpoint + _MidScale due to font sizing required to handle ranges has made display unusable when log started from _Setpoint
            v = Math.Max(v, 0.25 - Math.Log(_Setpoint - Signal - _MidScale + 1, _Setpoint - _MidScale + 1) * 0.25)
        End If

        ' The Double result is converted to the Integer return value.
        Return mSignalRect.Bottom - v * mSignalRect.Height
    End Function

    ''' <summary>
    ''' Scales the distance from the strip bottom linearly to 0..mSignalMax, shifts it by the
    ''' setpoint less 2047, and clamps the result to 0..mSignalMax.
    ''' </summary>
    <Obsolete("Not Yet Implemented")> Public Function GraphSignalAtY(ByVal Y As Integer) As Double
        ' 3/4's of scale
        Dim day As Integer
        day = ((mSignalRect.Bottom - Y) * mSignalMax) / mSignalRect.Height

        ' determin signed signal
        day = day - 2047 + _Setpoint

        ' clip 
        If day < 0 Then day = 0
        If day > mSignalMax Then day = mSignalMax

        Return day
    End Function

    ''' <summary>
    ''' Maps 0..10 linearly to bottom..top. For example, 5 lands at mid-height.
    ''' </summary>
    Protected Function GraphBargraph(ByVal BargraphValue As Integer) As Integer
        Return mBargraphRect.Bottom - BargraphValue / 10 * mBargraphRect.Height
    End Function

    Protected Function GraphOutput(ByVal Output As Boolean) As Integer
        If Output Then
            Return mOutputRect.Top
        End If
        Return mOutputRect.Bottom
    End Function
    ''' <summary>
    ''' Puts a true detect at mid-height, so its trace stays apart from an output trace at the top
    ''' of the same strip.
    ''' </summary>
    Protected Function GraphDetect(ByVal Detect As Boolean) As Integer
        If Detect Then
            Return mOutputRect.Top + CInt(mOutputRect.Height / 2)
        Else
            Return mOutputRect.Bottom
        End If
    End Function
#End Region
    ''' <summary>
    ''' Empties both the live history and the snapshot, then clears the drawing.
    ''' </summary>
    Public Overridable Sub GraphReset()
        mSamples.Clear()
        mSnapshotSamples.Clear()
        RestartGraph()
    End Sub
    ''' <summary>
    ''' Every sample is stored, but it is drawn only while live, visible and enabled. Samples that
    ''' were skipped appear later only through a paused replot of a snapshot.
    ''' </summary>
    Public Overridable Sub AddSample(ByVal sample As BelterioSample)
        mSamples.Add(sample)
        If Not mPaused And Me.Visible And mPlotEnabled Then
            PlotSample(sample)
        End If
    End Sub
    ''' <summary>
    ''' Draws the chosen window of the snapshot into g only, without touching the screen, and then
    ''' raises ReplayOccured describing that window.
    ''' </summary>
    Protected Overridable Sub ReplotSamples(ByVal g As Graphics)
        Dim SampleRange() As BelterioSample
        Dim dur As Double = mSnapshotSamples.TotalDuration
        Dim replayArgs As ReplayOccuredEventArgs

        ' sanity check
        If dur = 0 Then Exit Sub


        ' calculate the start of data based on the give offset
        Select Case mReplayOffset
            Case ReplayOffsetValue.StartOfData
                SampleRange = mSnapshotSamples.GetTimestampRange(mSnapshotSamples(0).TimeStamp, mGraphDuration)
                ' MoreData is true when the snapshot is longer than the window shown.
                replayArgs = New ReplayOccuredEventArgs(ReplayOffsetValue.StartOfData, dur > mGraphDuration)
            Case ReplayOffsetValue.EndOfData
                SampleRange = mSnapshotSamples.GetTimestampRange(mSnapshotSamples(mSnapshotSamples.Count - 1).TimeStamp, -mGraphDuration)
                replayArgs = New ReplayOccuredEventArgs(ReplayOffsetValue.EndOfData, dur > mGraphDuration)
            Case Else
                SampleRange = mSnapshotSamples.GetTimestampRange(mReplayOffset, mGraphDuration)
                ' For an explicit offset the event carries the offset minus the last sample's
                ' timestamp, and MoreData is always true.
                replayArgs = New ReplayOccuredEventArgs(mReplayOffset - mSnapshotSamples(mSnapshotSamples.Count - 1).TimeStamp, True)
        End Select

        ' check for reply mode with no data. samples should never be zero,
        ' but the range could be suspect
        mStartTime = -1
        If Not SampleRange Is Nothing Then
            Dim sample As BelterioSample
            For Each sample In SampleRange
                PlotSample(g, sample)
            Next
        End If
        OnReplayOccured(replayArgs)
    End Sub
    Protected Overridable Sub OnReplayOccured(ByVal e As ReplayOccuredEventArgs)
        RaiseEvent ReplayOccured(Me, e)
    End Sub
    ''' <summary>
    ''' Live plotting of one sample. It draws the segment from mLastSample to this sample in each
    ''' visible strip, wraps to the left edge when the sample passes the right edge, and keeps
    ''' mLastSample as the start of the next segment.
    ''' </summary>
    Protected Overridable Sub PlotSample(ByVal sample As BelterioSample)
        Dim ReplotCurrentWindow As Boolean = False

        ' First call after a restart: only the start is recorded. In triggered mode the sweep
        ' starts only when the previous sample's Output was true and this one's is false;
        ' mLastSample is updated on every call, so consecutive samples are compared until that
        ' edge arrives.
        If mStartTime < 0 Then
            'initialize mLastSample at plottime
            If (Me.mTriggered) Then
                ' If we are in triggered mode, wait for another falling edge
                ' triggered on this beam
                If mLastSample.Output And Not sample.Output Then
                    ' But don't sample the laser pulse
                    mStartTime = sample.TimeStamp
                End If
            Else
                mStartTime = sample.TimeStamp
            End If
            mLastSample = sample
            Return
        End If

        ' Reading PlotGraphics creates the bitmap if RestartGraph discarded it.
        Dim g As System.Drawing.Graphics = PlotGraphics

        Dim ScreenGraphics As Graphics
        ' Each segment is drawn twice: straight to the screen through ScreenGraphics for immediate
        ' display, and into the cached bitmap g so Paint can restore it later. Both draws must be
        ' kept in step.
        ScreenGraphics = Me.CreateGraphics
        Dim LastX, NowX, LastY, NowY As Integer, LastA, LastB As Double
        ' plot signal from last to new sample time, note samples are
        ' assumed to have the same time interval

        ' calculate last X time from last sample
        LastX = GraphTime(mLastSample.TimeStamp)

        ' calc current x from sample time
        NowX = GraphTime(sample.TimeStamp)

        ' A sample past the window is drawn at the right edge, and the wrap is handled after all
        ' strips are drawn.
        If NowX > mSignalRect.Right Then
            ReplotCurrentWindow = True
            ' Don't overflow signal rect.
            NowX = mSignalRect.Right
        End If
        ' copy last signal to a temp
        LastA = mLastSample.Signal

        ' copy latest signal to a temp
        LastB = sample.Signal

        ' The selection frame is inverted on screen. If this segment's column touches the frame,
        ' the frame is removed here and restored at the end, so the new drawing does not leave
        ' half-inverted pixels.
        Dim isSelected As Boolean
        If Me.mSelectedArea.IsEmpty Then
            isSelected = False
        Else
            isSelected = Me.RectangleToScreen(New Rectangle(LastX, Me.mSignalRect.Top, (NowX - LastX) + 1, Me.mSignalRect.Height)).IntersectsWith(Me.mSelectedArea)
        End If

        If isSelected Then
            ControlPaint.DrawReversibleFrame(Me.mSelectedArea, Me.BackColor, SelectedAreaStyle)
        End If

        If Me.mShowSignal Then
            If (NowX <> LastX) Then
                'clear previous line plus 1 pixel. - we don;t clear the whole
                'graph rect as it is way too slow, but need to ensure that we 
                ' erase the previous sweep marker
                ScreenGraphics.FillRectangle(
                    _Colors.BackgroundBrush,
                    (LastX + 1),
                    mSignalRect.Top,
                    (NowX - LastX),
                    mSignalRect.Height + 1)
                g.FillRectangle(
                    _Colors.BackgroundBrush,
                    (LastX + 1),
                    mSignalRect.Top,
                    (NowX - LastX),
                    mSignalRect.Height + 1)
                ' The marker sits one pixel right of the new point. The next segment's fill starts
                ' at LastX + 1, which is this NowX + 1, so the next segment erases it.
                If ((Me.mShowSweep) AndAlso ((NowX + 1) <= mSignalRect.Right)) Then
                    ' Shift mark right on
                    ScreenGraphics.DrawLine(_Colors.SweepPen, (NowX + 1), mSignalRect.Top, (NowX + 1), mSignalRect.Bottom)
                    g.DrawLine(_Colors.SweepPen, (NowX + 1), mSignalRect.Top, (NowX + 1), mSignalRect.Bottom)
                End If
            End If

            ' Plot the threshold lines.
            Dim t As Integer
            ' Drawn from slot 3 down to 0, so where lines coincide threshold 0 ends up on top.
            ' Lines whose y falls above the plot area are skipped.
            For t = 3 To 0 Step -1
                If mThresholds(t) <> -1 Then
                    LastY = GraphSignal(mThresholds(t))
                    NowY = GraphSignal(mThresholds(t))
                    If LastY >= Me.mPlotAreaRect.Top And NowY >= Me.mPlotAreaRect.Top Then
                        If (NowX <> LastX) Then
                            ScreenGraphics.DrawLine(_Colors.ThresholdPen(t), LastX, LastY, NowX, LastY)
                            g.DrawLine(_Colors.ThresholdPen(t), LastX, LastY, NowX, LastY)
                        End If
                        If (NowY <> LastY) Then
                            ScreenGraphics.DrawLine(_Colors.ThresholdPen(t), NowX, LastY, NowX, NowY)
                            g.DrawLine(_Colors.ThresholdPen(t), NowX, LastY, NowX, NowY)
                        End If
                    End If
                End If
            Next

            LastY = GraphSignal(LastA)
            NowY = GraphSignal(LastB)
            LastA = LastB
            ' Stepwise holds the previous value across and then jumps vertically, Linear draws a
            ' straight diagonal line, and Dot draws a short two-pixel stroke at the new point
            ' only.
            Select Case Me._DrawMode
                Case DrawModes.Stepwise
                    If (NowX <> LastX) Then
                        ScreenGraphics.DrawLine(_Colors.SignalPen, LastX, LastY, NowX, LastY)
                        g.DrawLine(_Colors.SignalPen, LastX, LastY, NowX, LastY)
                    End If
                    If NowY <> LastY Then
                        ScreenGraphics.DrawLine(_Colors.SignalPen, NowX, LastY, NowX, NowY)
                        g.DrawLine(_Colors.SignalPen, NowX, LastY, NowX, NowY)
                    End If
                Case DrawModes.Linear
                    If (NowX <> LastX) Or (NowY <> LastY) Then
                        ScreenGraphics.DrawLine(_Colors.SignalPen, LastX, LastY, NowX, NowY)
                        g.DrawLine(_Colors.SignalPen, LastX, LastY, NowX, NowY)
                    End If

                Case DrawModes.Dot
                    If (NowX <> LastX) Or (NowY <> LastY) Then
                        ScreenGraphics.DrawLine(_Colors.SignalPen, NowX, NowY, NowX + 1, NowY + 1)
                        g.DrawLine(_Colors.SignalPen, NowX, NowY, NowX + 1, NowY + 1)
                    End If

            End Select
        End If

        If Me.mShowBargraph Then
            If (NowX <> LastX) Then
                ' Shift mark right on
                ScreenGraphics.FillRectangle(_Colors.BackgroundBrush, (LastX + 1), mBargraphRect.Top, (NowX - LastX), mBargraphRect.Height + 1)
                g.FillRectangle(_Colors.BackgroundBrush, (LastX + 1), mBargraphRect.Top, (NowX - LastX), mBargraphRect.Height + 1)
                If ((Me.mShowSweep) AndAlso ((NowX + 1) <= mBargraphRect.Right)) Then
                    ' Shift mark right on
                    ScreenGraphics.DrawLine(_Colors.SweepPen, (NowX + 1), mBargraphRect.Top, (NowX + 1), mBargraphRect.Bottom)
                    g.DrawLine(_Colors.SweepPen, (NowX + 1), mBargraphRect.Top, (NowX + 1), mBargraphRect.Bottom)
                End If
            End If
            ' The bargraph is always drawn stepwise with the signal pen.
            LastY = GraphBargraph(mLastSample.Bargraph)
            NowY = GraphBargraph(sample.Bargraph)
            If (NowX <> LastX) Then
                ScreenGraphics.DrawLine(_Colors.SignalPen, LastX, LastY, NowX, LastY)
                g.DrawLine(_Colors.SignalPen, LastX, LastY, NowX, LastY)
            End If
            If NowY <> LastY Then
                ScreenGraphics.DrawLine(_Colors.SignalPen, NowX, LastY, NowX, NowY)
                g.DrawLine(_Colors.SignalPen, NowX, LastY, NowX, NowY)
            End If
        End If

        If Me.mShowOutput Then
            If (NowX <> LastX) Then

                ' Shift mark right on
                ScreenGraphics.FillRectangle(_Colors.BackgroundBrush, (LastX + 1), mOutputRect.Top, (NowX - LastX), mOutputRect.Height + 1)
                g.FillRectangle(_Colors.BackgroundBrush, (LastX + 1), mOutputRect.Top, (NowX - LastX), mOutputRect.Height + 1)
                If ((Me.mShowSweep) AndAlso ((NowX + 1) <= mOutputRect.Right)) Then
                    ' Shift mark right on
                    ScreenGraphics.DrawLine(_Colors.SweepPen, (NowX + 1), mOutputRect.Top, (NowX + 1), mOutputRect.Bottom)
                    g.DrawLine(_Colors.SweepPen, (NowX + 1), mOutputRect.Top, (NowX + 1), mOutputRect.Bottom)
                End If
            End If

            ' Detect is drawn before output, so the output trace covers it where they overlap.
            If Me.mShowDetect Then
                LastY = GraphDetect(mLastSample.Detect)
                NowY = GraphDetect(sample.Detect)
                If (NowX <> LastX) Then
                    ScreenGraphics.DrawLine(_Colors.DetectPen, LastX, LastY, NowX, LastY)
                    g.DrawLine(_Colors.DetectPen, LastX, LastY, NowX, LastY)
                End If
                If NowY <> LastY Then
                    ScreenGraphics.DrawLine(_Colors.DetectPen, NowX, LastY, NowX, NowY)
                    g.DrawLine(_Colors.DetectPen, NowX, LastY, NowX, NowY)
                End If
            End If
            LastY = GraphOutput(mLastSample.Output)
            NowY = GraphOutput(sample.Output)
            If (NowX <> LastX) Then
                ScreenGraphics.DrawLine(_Colors.OutputPen, LastX, LastY, NowX, LastY)
                g.DrawLine(_Colors.OutputPen, LastX, LastY, NowX, LastY)
            End If
            If NowY <> LastY Then
                ScreenGraphics.DrawLine(_Colors.OutputPen, NowX, LastY, NowX, NowY)
                g.DrawLine(_Colors.OutputPen, NowX, LastY, NowX, NowY)
            End If
        End If

        ' The mode used above leaves an empty marker to the left of
        ' the sweep line.  Crear this here instead of feathering the
        ' collection with NAN data.
        If (ReplotCurrentWindow) Then
            If Me.mShowSignal Then
                ScreenGraphics.FillRectangle(_Colors.BackgroundBrush, mSignalRect.Left, mSignalRect.Top, 1, mSignalRect.Height + 1)
                g.FillRectangle(_Colors.BackgroundBrush, mSignalRect.Left, mSignalRect.Top, 1, mSignalRect.Height + 1)
            End If
            If Me.mShowBargraph Then
                ScreenGraphics.FillRectangle(_Colors.BackgroundBrush, mBargraphRect.Left, mBargraphRect.Top, 1, mBargraphRect.Height + 1)
                g.FillRectangle(_Colors.BackgroundBrush, mBargraphRect.Left, mBargraphRect.Top, 1, mBargraphRect.Height + 1)
            End If
            If Me.mShowOutput Then
                ScreenGraphics.FillRectangle(_Colors.BackgroundBrush, mOutputRect.Left, mOutputRect.Top, 1, mOutputRect.Height + 1)
                g.FillRectangle(_Colors.BackgroundBrush, mOutputRect.Left, mOutputRect.Top, 1, mOutputRect.Height + 1)
            End If
            ' In triggered mode the sweep waits for the next falling edge, with this sample kept
            ' as the previous one so edge detection carries on.
            If (Me.mTriggered) Then
                mStartTime = -1
                mLastSample = sample
            Else
                ' Advances the start by exactly one window. Example: with a 5 s window started at
                ' 0 s, a sample at 5.2 s moves the start to 5 s and the next segment begins at the
                ' left edge. A gap longer than a window restarts the start at the sample itself.
                mStartTime = mStartTime + (mGraphDuration * BelterioSample.TimeStampPerSecond)
                If (GraphTime(sample.TimeStamp) > mSignalRect.Right) Then
                    mStartTime = sample.TimeStamp
                    mLastSample = sample
                Else
                    ' The previous point becomes a sample built from the new start time and this
                    ' sample, so the next segment runs from the left edge.
                    mLastSample = New BelterioSample(mStartTime, sample)
                End If
            End If
        Else
            mLastSample = sample
        End If
        If isSelected Then
            ControlPaint.DrawReversibleFrame(Me.mSelectedArea, Me.BackColor, SelectedAreaStyle)
        End If

        ' A new screen Graphics is created and disposed on every call, so none is held between
        ' samples.
        ScreenGraphics.Dispose()
    End Sub
    ''' <summary>
    ''' Replay version: it draws into g only, with no background fills, sweep markers, selection
    ''' handling or triggering, since RestartGraph has just given it a freshly cleared bitmap. The x
    ''' mapping and wrap bookkeeping are the same as in the live version.
    ''' </summary>
    Protected Overridable Sub PlotSample(ByVal g As Graphics, ByVal sample As BelterioSample)
        Dim ReplotCurrentWindow As Boolean = False

        If mStartTime < 0 Then
            mStartTime = sample.TimeStamp
            mLastSample = sample
            Return
        End If

        Dim LastX, NowX, LastY, NowY As Integer
        ' plot signal from last to new sample time, note samples are
        ' assumed to have the same time interval

        ' calculate last X time from last sample
        LastX = GraphTime(mLastSample.TimeStamp)

        ' calc current x from sample time
        NowX = GraphTime(sample.TimeStamp)
        If NowX > mSignalRect.Right Then
            ReplotCurrentWindow = True
            ' Don't overflow signal rect.
            NowX = mSignalRect.Right
        End If

        If Me.mShowSignal Then
            Dim t As Integer
            ' Plot the threshold lines.
            For t = 3 To 0 Step -1
                If mThresholds(t) <> -1 Then
                    LastY = GraphSignal(mThresholds(t))
                    NowY = GraphSignal(mThresholds(t))
                    If LastY >= Me.mPlotAreaRect.Top And NowY >= Me.mPlotAreaRect.Top Then
                        If (NowX <> LastX) Then
                            g.DrawLine(_Colors.ThresholdPen(t), LastX, LastY, NowX, LastY)
                        End If
                        If (NowY <> LastY) Then
                            g.DrawLine(_Colors.ThresholdPen(t), NowX, LastY, NowX, NowY)
                        End If
                    End If
                End If
            Next

            ' scale signal values from samples    
            LastY = GraphSignal(mLastSample.Signal)
            NowY = GraphSignal(sample.Signal)

            Select Case Me._DrawMode
                Case DrawModes.Stepwise
                    If (NowX <> LastX) Then
                        g.DrawLine(_Colors.SignalPen, LastX, LastY, NowX, LastY)
                    End If
                    If (NowY <> LastY) Then
                        g.DrawLine(_Colors.SignalPen, NowX, LastY, NowX, NowY)
                    End If

                Case DrawModes.Linear
                    If ((NowX <> LastX) Or (NowY <> LastY)) Then
                        g.DrawLine(_Colors.SignalPen, LastX, LastY, NowX, NowY)
                    End If

                Case DrawModes.Dot
                    If ((NowX <> LastX) Or (NowY <> LastY)) Then
                        g.DrawLine(_Colors.SignalPen, NowX, NowY, NowX + 1, NowY + 1)
                    End If

            End Select
        End If

        If Me.mShowBargraph Then
            LastY = GraphBargraph(mLastSample.Bargraph)
            NowY = GraphBargraph(sample.Bargraph)
            If (NowX <> LastX) Then
                g.DrawLine(_Colors.SignalPen, LastX, LastY, NowX, LastY)
            End If
            If NowY <> LastY Then
                g.DrawLine(_Colors.SignalPen, NowX, LastY, NowX, NowY)
            End If
        End If

        If Me.mShowOutput Then
            If Me.mShowDetect Then
                LastY = GraphDetect(mLastSample.Detect)
                NowY = GraphDetect(sample.Detect)
                If (NowX <> LastX) Then
                    g.DrawLine(_Colors.DetectPen, LastX, LastY, NowX, LastY)
                End If
                If NowY <> LastY Then
                    g.DrawLine(_Colors.DetectPen, NowX, LastY, NowX, NowY)
                End If
            End If
            LastY = GraphOutput(mLastSample.Output)
            NowY = GraphOutput(sample.Output)
            If (NowX <> LastX) Then
                g.DrawLine(_Colors.OutputPen, LastX, LastY, NowX, LastY)
            End If
            If NowY <> LastY Then
                g.DrawLine(_Colors.OutputPen, NowX, LastY, NowX, NowY)
            End If
        End If

        ' The mode used above leaves an empty marker to the left of
        ' the sweep line.  Crear this here instead of feathering the
        ' collection with NAN data.
        If (ReplotCurrentWindow) Then
            mStartTime = mStartTime + (mGraphDuration * BelterioSample.TimeStampPerSecond)
            If (GraphTime(sample.TimeStamp) > mSignalRect.Right) Then
                mStartTime = sample.TimeStamp
                mLastSample = sample
            Else
                mLastSample = New BelterioSample(mStartTime, sample)
            End If
        Else
            mLastSample = sample
        End If
    End Sub
#Region "BelterioDevice Event Handlers"
    ''' <summary>
    ''' Matches AddSample so it can be passed to Invoke.
    ''' </summary>
    Private Delegate Sub AddSample_Delegate(ByVal sample As BelterioSample)
    ''' <summary>
    ''' Samples that arrive before the window handle exists are dropped. Otherwise they are added on
    ''' the control's thread, through a blocking Invoke when the event is raised on another thread.
    ''' </summary>
    Private Sub _drop_SampleUpdated(ByVal sender As Object, ByVal e As SensorDrop.SampleUpdatedEventArgs) Handles _drop.SampleUpdated
        If Me.IsHandleCreated Then
            If Me.InvokeRequired Then
                Dim d As New AddSample_Delegate(AddressOf AddSample)
                Me.Invoke(d, New Object() {e.Sample})
            Else
                AddSample(e.Sample)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the scale settings from the drop. After the first five characters, the first reply
    ''' holds 4-digit hex fields for thresholds 0 and 1 and the setpoint. Int16 parsing turns hex
    ''' values of 8000 and above into negative numbers.
    ''' </summary>
    Public Sub ResetSettings()
        Dim br As String
        br = Me._drop.Request("r05000003").Substring(5)
        mThresholds(0) = Convert.ToInt16(br.Substring(0, 4), 16)
        mThresholds(1) = Convert.ToInt16(br.Substring(4, 4), 16)
        Me._Setpoint = Convert.ToInt16(br.Substring(8, 4), 16)

        Me._MidScale = Convert.ToUInt16(Me._drop.Request("r0511").Substring(5), 16)
        ' A mid-scale of 65535 leaves thresholds 2 and 3 unchanged and uses a quarter of the
        ' setpoint, for example 512 for 2048.
        If Me._MidScale = 65535 Then
            Me._MidScale = Me._Setpoint * 0.25
        Else
            ' Example: a mid-scale of 800 puts thresholds 2 and 3 at the setpoint ± 500 and makes
            ' _MidScale 1500.
            mThresholds(2) = Me._Setpoint + CInt(Me._MidScale * 5 / 8)
            mThresholds(3) = Me._Setpoint - CInt(Me._MidScale * 5 / 8)
            Me._MidScale = Me._MidScale * 15 / 8
        End If
        ' Relayout restarts the graph, so the labels and traces are redrawn on the new scale.
        Me.PerformLayout()
    End Sub

    Private Delegate Sub ResetSettingsDelegate()
    ''' <summary>
    ''' Always marshals onto the control's thread with a blocking Invoke, and only once the handle
    ''' exists.
    ''' </summary>
    Private Sub _drop_SettingsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _drop.SettingsChanged
        If Me.IsHandleCreated Then
            Me.Invoke(New ResetSettingsDelegate(AddressOf ResetSettings))
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Carries the duration in seconds after Zoom has clipped it.
    ''' </summary>
    Public Class DurationChangedEventArgs : Inherits EventArgs
        Private mGraphDuration As Double
        Public ReadOnly Property GraphDuration() As Double
            Get
                Return mGraphDuration
            End Get
        End Property
        Public Sub New(ByVal GraphDuration As Double)
            mGraphDuration = GraphDuration
        End Sub
    End Class

    ''' <summary>
    ''' Offset is either a ReplayOffsetValue or, for an explicit window, the offset minus the last
    ''' sample's timestamp. MoreData tells whether the window shows less than the whole snapshot.
    ''' </summary>
    Public Class ReplayOccuredEventArgs : Inherits EventArgs
        Private _Offset As Long
        Private _MoreData As Boolean
        Public ReadOnly Property Offset() As Long
            Get
                Return _Offset
            End Get
        End Property
        Public ReadOnly Property MoreData() As Boolean
            Get
                Return _MoreData
            End Get
        End Property
        Public Sub New(ByVal Offset As Long, ByVal MoreData As Boolean)
            Me._Offset = Offset
            Me._MoreData = MoreData
        End Sub
    End Class

End Class
