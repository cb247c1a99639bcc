' ToolVM is a pane view model that follows whichever DrawingVM is current. When constructed with a
' MainWindowVM, it copies the main window's ActiveDrawing, and it replaces that drawing whenever a
' DrawingChanged ApplicationMessage arrives on the default MVVM Light Messenger. Every change of
' Drawing goes through OnDrawingChanged, which calls the OnDrawingChanging hook while the old
' drawing is still stored, then stores the new one and raises PropertyChanged. ToolBoxVM builds on
' this with a fixed palette of DrawingObject prototypes: basic shapes first, then Symbol entries
' tagged with Category strings. SelectedTool marks one prototype, and GetSelectedToolClone hands
' out a copy of it rather than the list entry itself.
Imports GalaSoft.MvvmLight.Messaging
Imports System.ComponentModel
Imports XPressBadge.Common

''' <summary>
''' Base for tool panes: holds a name and an icon and keeps Drawing in step with the application's
''' current drawing.
''' </summary>
Public Class ToolVM

    Inherits PaneVM
    ''' <summary>
    ''' Main window view model given at construction. It may be Nothing, as the parameterless
    ''' ToolBoxVM constructor passes, and then Drawing starts as Nothing.
    ''' </summary>
    Private _MainWindowVM As MainWindowVM
    Private _Name As String


    ''' <summary>
    ''' Protected backing field for Icon, written through the base Set helper by the property below.
    ''' </summary>
    Protected _Icon As String

    ''' <summary>
    ''' Name and Title receive the same string here, and later changes to Name do not update Title.
    ''' The Drawing assignment and every handled message go through the Drawing setter. So overrides
    ''' of OnDrawingChanged or OnDrawingChanging already run during this base constructor, before
    ''' the derived class's field initializers and constructor body.
    ''' </summary>
    Public Sub New(mainVM As MainWindowVM, name As String)
        _MainWindowVM = mainVM
        Me.Name = name
        Title = name
        If _MainWindowVM IsNot Nothing Then
            Drawing = _MainWindowVM.ActiveDrawing
        End If
        ' Registers Me as recipient for ApplicationMessage(Of DrawingVM). Messages with any other
        ' Message value are ignored, and a Nothing Content clears Drawing.
        Messenger.[Default].Register(Of ApplicationMessage(Of DrawingVM))(Me,
                Sub(msg) If msg.Message = ApplicationMessageType.DrawingChanged Then Drawing = msg.Content)

    End Sub

    ''' <summary>
    ''' Plain property with no change notification, unlike Icon and Drawing, so bindings do not see
    ''' a Name changed after construction.
    ''' </summary>
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Public Property Icon As String
        Get
            Return _Icon
        End Get
        Set(value As String)
            ' Delegates storage and notification to the inherited Set helper, which receives the
            ' field by reference together with the property name it reports.
            MyBase.Set("Icon", _Icon, value, False)
        End Set
    End Property

    ''' <summary>
    ''' In this file only OnDrawingChanged writes this field, so each write shown here is
    ''' accompanied by the hook call and the notification.
    ''' </summary>
    Protected _Drawing As DrawingVM = Nothing
    Public Property Drawing As DrawingVM
        Get
            Return _Drawing
        End Get
        Set(value As DrawingVM)
            ' Reference comparison: assigning the instance already held, including Nothing over
            ' Nothing, does nothing, so there is no hook call and no PropertyChanged.
            If Not _Drawing Is value Then
                OnDrawingChanged(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Order matters. The hook runs while _Drawing still holds the old drawing, and PropertyChanged
    ''' fires only after the new one is stored, so listeners read the new value. An override must
    ''' call this base version or set _Drawing itself, or the property never changes.
    ''' </summary>
    Protected Overridable Sub OnDrawingChanged(value As DrawingVM)
        OnDrawingChanging()
        _Drawing = value
        RaisePropertyChanged("Drawing")
    End Sub
    ''' <summary>
    ''' Empty hook. When it runs, _Drawing still refers to the outgoing drawing, so an override can
    ''' act on that drawing before it is replaced.
    ''' </summary>
    Protected Overridable Sub OnDrawingChanging()

    End Sub
End Class
''' <summary>
''' Toolbox pane exposing a fixed palette of DrawingObject prototypes and the currently selected
''' one.
''' </summary>
Public Class ToolBoxVM
    Inherits ToolVM
    ''' <summary>
    ''' Fixed identifier given to ContentId in the constructor.
    ''' </summary>
    Public Const ToolContentId = "ToolboxTool"

    ''' <summary>
    ''' This is a plain List, so the Add calls in the constructor raise no notification. Only
    ''' replacing the whole list through Tools, or the explicit RaisePropertyChanged at the end of
    ''' the constructor, tells bindings about changes.
    ''' </summary>
    Private _Tools As New List(Of DrawingObject)
    Public Property Tools As List(Of DrawingObject)
        Get
            Return _Tools
        End Get
        Set(value As List(Of DrawingObject))
            ' Reference check: reassigning the same list instance raises nothing, even if its
            ' contents were altered.
            If _Tools IsNot value Then
                _Tools = value
                RaisePropertyChanged("Tools")

            End If

        End Set


    End Property


    Private _SelectedTool As DrawingObject
    Public Property SelectedTool As DrawingObject
        Get
            Return _SelectedTool
        End Get
        Set(value As DrawingObject)
            ' There is no equality check here, so every assignment, even of the same tool, raises
            ' both notifications. IsToolSelected is raised too because it is computed from
            ' _SelectedTool and has no setter of its own.
            _SelectedTool = value
            RaisePropertyChanged("SelectedTool")
            RaisePropertyChanged("IsToolSelected")
        End Set
    End Property

    Public ReadOnly Property IsToolSelected As Boolean
        Get
            ' True whenever a tool is selected; setting SelectedTool to Nothing makes it False.
            Return _SelectedTool IsNot Nothing

        End Get
    End Property

    Public Sub New()
        ' Passes Nothing as the main window, so no initial drawing is taken and Drawing stays
        ' Nothing until a DrawingChanged message arrives.
        Me.New(Nothing)
    End Sub

    Public Sub New(mainVM As MainWindowVM, Optional ByVal resourcePath As String = Nothing)
        ' The base receives Toolbox as both Name and Title.
        MyBase.New(mainVM, "Toolbox")
        Me.ContentId = ToolContentId

        ' Basic drawing objects come first, each a default-constructed prototype. The order of
        ' these Add calls is the order Tools exposes.
        _Tools.Add(New Ellipse())
        _Tools.Add(New Line())
        _Tools.Add(New Label())
        _Tools.Add(New Image())
        _Tools.Add(New NGon())
        _Tools.Add(New Rectangle())
        _Tools.Add(New Barcode())
        _Tools.Add(New Magstripe())

        ' Symbol tools
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Four_point_star, .Category = "Stars"})
        ' Symbol entries differ only by SymbolType and a Category literal, and entries share a
        ' category only when their strings match exactly. Only part of SymbolType gets an entry:
        ' Diamond, Arrow, Announcement, the action-button members, and polygons such as Hexagon
        ' and Octagon are not added. A shape appears in the palette only once a line for it is
        ' added here.
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Five_point_star, .Category = "Stars"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Six_point_star, .Category = "Stars"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Seven_point_star, .Category = "Stars"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Eight_point_star, .Category = "Stars"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Twelve_point_star, .Category = "Stars"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Sixteen_point_star, .Category = "Stars"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.TwentyFour_point_star, .Category = "Stars"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.ThirtyTwo_point_star, .Category = "Stars"})

        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Bent_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Bent_up_arrow, .Category = "Arrows"})

        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Left_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Left_right_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Left_right_up_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Left_up_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Curved_left_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Curved_right_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Curved_up_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Curved_down_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Quad_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Right_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Right_arrow_2, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Up_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Up_down_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Up_down_arrow_2, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.U_turn_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Down_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Circular_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Notched_right_arrow, .Category = "Arrows"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Striped_right_arrow, .Category = "Arrows"})

        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Plus, .Category = "Math"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Minus, .Category = "Math"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Multiply, .Category = "Math"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Division, .Category = "Math"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Equal, .Category = "Math"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Not_equal, .Category = "Math"})

        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_card, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_collate, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_connector, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_decision, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_delay, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_direct_access_storage, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_display, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_document, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_extract, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_internal_storage, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_magnetic_disk, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_manual_input, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_manual_operation, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_merge, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_multidocument, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_off_page_connector, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_or, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_predefined_process, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_preparation, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_punched_tape, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_sequential_access_storage, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_sort, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_stored_data, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_summing_junction, .Category = "Flowchart"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Flowchart_terminator, .Category = "Flowchart"})

        ' Callout heads this group although its enum member sits near the start of SymbolType.
        ' Palette order follows these Add calls, not enum order.
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Callout, .Category = "Callouts"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Left_arrow_callout, .Category = "Callouts"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Left_right_arrow_callout, .Category = "Callouts"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Quad_arrow_callout, .Category = "Callouts"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Right_arrow_callout, .Category = "Callouts"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Up_arrow_callout, .Category = "Callouts"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Down_arrow_callout, .Category = "Callouts"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Cloud_callout, .Category = "Callouts"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Line_callout_1, .Category = "Callouts"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Line_callout_2, .Category = "Callouts"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Line_callout_3, .Category = "Callouts"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Oval_callout, .Category = "Callouts"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Rectangular_callout, .Category = "Callouts"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Rounded_rectangular_callout, .Category = "Callouts"})

        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Round_diagonal_corner_rectangle, .Category = "Rectangles"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Round_same_side_corner_rectangle, .Category = "Rectangles"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Round_single_corner_rectangle, .Category = "Rectangles"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Rounded_rectangle, .Category = "Rectangles"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Rounded_rectangle_2, .Category = "Rectangles"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Snip_and_round_single_corner_rectangle, .Category = "Rectangles"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Snip_and_round_single_corner_rectangle_2, .Category = "Rectangles"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Snip_diagonal_corner_rectangle, .Category = "Rectangles"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Snip_same_side_corner_rectangle, .Category = "Rectangles"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Snip_single_corner_rectangle, .Category = "Rectangles"})
        ' Rectangle_2 is a Symbol in the Rectangles group, separate from the Rectangle drawing
        ' object added earlier.
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Rectangle_2, .Category = "Rectangles"})

        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Curved_down_ribbon, .Category = "Ribbons"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Curved_up_ribbon, .Category = "Ribbons"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Down_ribbon, .Category = "Ribbons"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Up_ribbon, .Category = "Ribbons"})


        ' The Miscellaneous entries span three runs of Add calls, all carrying the same Category
        ' literal.
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Banner, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Oblong, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Bevel, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Can, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Block_arc, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Chevron, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Cross, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Cube, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Chord, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Cloud, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Diagonal_stripe, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Donut, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Double_wave, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Explosion_1, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Explosion_2, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Folded_corner, .Category = "Miscellaneous"})

        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Frame, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Half_frame, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Heart, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Horizontal_scroll, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Lightning_bolt, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Moon, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.No_symbol, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Smiley_face, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Sun, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Teardrop, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Vertical_scroll, .Category = "Miscellaneous"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Wave, .Category = "Miscellaneous"})

        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Plaque, .Category = "Miscellaneous"})

        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.L_shape, .Category = "Shapes"})
        ' RightAngledTriangle and Right_triangle are distinct SymbolType members, both placed
        ' under Shapes.
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.RightAngledTriangle, .Category = "Shapes"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Pie, .Category = "Shapes"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Pie_2, .Category = "Shapes"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Right_triangle, .Category = "Shapes"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Parallelogram, .Category = "Shapes"})
        _Tools.Add(New Symbol() With {.SymbolType = SymbolType.Trapezoid, .Category = "Shapes"})

        ' This call is needed because the Add calls above bypass the Tools setter and List raises
        ' no events of its own.
        RaisePropertyChanged("Tools")

    End Sub

    Public Function GetSelectedToolClone() As DrawingObject
        ' The null-conditional call returns Nothing when no tool is selected, instead of throwing.
        ' Otherwise callers get Clone's result, so the prototype held in Tools is not itself
        ' handed out.
        Return _SelectedTool?.Clone()
    End Function
End Class
