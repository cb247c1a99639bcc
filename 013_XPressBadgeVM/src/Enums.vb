''' <summary>
''' Enumerations shared by the badge designer's view models: status message kinds, bit-flag
''' manipulation modes, the shape catalogue behind Symbol tools, barcode formats, text decorations
''' and measurement units. Only ManipulationModes and BarcodeType assign explicit numbers. The other
''' enums take implicit values counting up from zero in declaration order.
''' </summary>
Public Enum StatusIcon
    Message
    [Error]
End Enum

''' <summary>
''' Bit flags: each single mode owns one bit and the combined members are Or-ed from them, so a mode
''' is tested with And, for example (mode And Rotate) &lt;&gt; 0.
''' </summary>
Public Enum ManipulationModes

    None = 0

    TranslateX = 1
    TranslateY = 2
    ''' <summary>
    ''' Translate is 1 Or 2 = 3, meaning TranslateX and TranslateY set together.
    ''' </summary>
    Translate = TranslateX Or TranslateY

    Rotate = 4

    Scale = 8

    PivotX = 16
    PivotY = 32
    ''' <summary>
    ''' PivotXY is 16 Or 32 = 48.
    ''' </summary>
    PivotXY = PivotX Or PivotY


    ''' <summary>
    ''' All is 8 Or 4 Or 3 Or 48 = 63, every defined bit. A new single mode is not included here
    ''' until it is Or-ed in.
    ''' </summary>
    All = Scale Or Rotate Or Translate Or PivotXY

End Enum

''' <summary>
''' Values are implicit and sequential from Diamond = 0. Inserting or reordering a member renumbers
''' every member after it and changes any value stored or compared as a number.
''' </summary>
Public Enum SymbolType
    Diamond
    Banner
    Callout
    Oblong
    Arrow
    Announcement
    RightAngledTriangle

    'Stars
    Four_point_star
    Five_point_star
    Six_point_star
    Seven_point_star
    Eight_point_star
    Twelve_point_star
    Sixteen_point_star
    TwentyFour_point_star
    ThirtyTwo_point_star

    'ActionButtons
    Back_or_previous
    Beginning
    Document
    [End]
    Forward_or_next
    Help
    Home
    Information
    Movie
    [Return]
    Sound

    Bent_arrow
    Bent_up_arrow
    Bevel
    Block_arc
    Can
    Chevron
    Chord
    Circular_arrow
    Cloud
    Cloud_callout
    Cross
    Cube
    Curved_down_arrow
    Curved_down_ribbon
    Curved_left_arrow
    Curved_right_arrow
    Curved_up_arrow
    Curved_up_ribbon
    Decagon
    Diagonal_stripe
    Division
    Dodecagon
    Donut
    Double_wave
    Down_arrow
    Down_arrow_callout
    Down_ribbon
    Equal
    Explosion_1
    Explosion_2
    Flowchart_card
    Flowchart_collate
    Flowchart_connector
    Flowchart_decision
    Flowchart_delay
    Flowchart_direct_access_storage
    Flowchart_display
    Flowchart_document
    Flowchart_extract
    Flowchart_internal_storage
    Flowchart_magnetic_disk
    Flowchart_manual_input
    Flowchart_manual_operation
    Flowchart_merge
    Flowchart_multidocument
    Flowchart_off_page_connector
    Flowchart_or
    Flowchart_predefined_process
    Flowchart_preparation
    Flowchart_punched_tape
    Flowchart_sequential_access_storage
    Flowchart_sort
    Flowchart_stored_data
    Flowchart_summing_junction
    Flowchart_terminator
    Folded_corner
    Frame
    Half_frame
    Heart
    Heptagon
    Hexagon
    Horizontal_scroll
    Isosceles_triangle
    Isosceles_triangle_2
    Left_arrow
    Left_arrow_callout
    Left_right_arrow
    Left_right_arrow_callout
    Left_right_up_arrow
    Left_up_arrow
    Lightning_bolt
    Line_callout_1
    Line_callout_2
    Line_callout_3
    L_shape
    Minus
    Moon
    Multiply
    No_symbol
    Not_equal
    Notched_right_arrow
    Octagon
    Oval
    Oval_2
    Oval_callout
    Parallelogram
    Pentagon
    Pie
    Pie_2
    Plaque
    Plus
    Quad_arrow
    Quad_arrow_callout
    Rectangle
    Rectangle_2
    Rectangular_callout
    Regular_pentagon
    Right_arrow
    Right_arrow_2
    Right_arrow_callout
    Right_triangle
    Round_diagonal_corner_rectangle
    Round_same_side_corner_rectangle
    Round_single_corner_rectangle
    Rounded_rectangle
    Rounded_rectangle_2
    Rounded_rectangular_callout
    Smiley_face
    Snip_and_round_single_corner_rectangle
    Snip_and_round_single_corner_rectangle_2
    Snip_diagonal_corner_rectangle
    Snip_same_side_corner_rectangle
    Snip_single_corner_rectangle
    Striped_right_arrow
    Sun
    Teardrop
    Trapezoid
    Up_arrow
    Up_arrow_callout
    Up_ribbon
    Up_down_arrow
    Up_down_arrow_2
    U_turn_arrow
    Vertical_scroll
    Wave
End Enum
''' <summary>
''' Each value is a distinct power of two, so several types fit in one Or-ed mask. Some bits, such
''' as 8 and 512, have no member.
''' </summary>
Public Enum BarcodeType
    AZTEC = 1
    CODABAR = 2
    CODE_39 = 4
    CODE_128 = 16
    DATA_MATRIX = 32
    EAN_8 = 64
    EAN_13 = 128
    ITF = 256
    PDF_417 = 1024
    QR_CODE = 2048
    UPC_A = 16384
    MSI = 131072
    PLESSEY = 262144
End Enum

Public Enum TextDecorationType
    None
    Underline
    Overline
    Baseline
    StrikeThrough
End Enum

Public Enum Unit
    Inch
    Centimeter
End Enum
