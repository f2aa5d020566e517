' Declares the state shared by this partial form class: a factor dataset with the current row or
' an array of rows and an index into it, three layout definition strings with built-in defaults,
' paper size and right-to-left text format, drawing brushes and pens, images each paired with a
' memory stream field, and mouse, zoom and font-dialog fields. Only the constructor runs code
' here, and it just calls InitializeComponent to build the designer controls.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.IO
Imports System.Math
Imports AccWin.AccTools

Imports AccWinData
Imports AccWinData.dsFactor

Partial Public Class FactorPrintM
    Inherits BaseFormRad

    Private FactorRow As AccFactorRow
    Private DefineFactor As Boolean
    ''' <summary>
    ''' ReadOnly fixes only the reference: the dataset's tables and rows can still be filled and
    ''' changed.
    ''' </summary>
    Private ReadOnly dsMain As New dsFactor
    Private DefineType As AccTypes.FactorType
    Private DefineTypeAdd As Integer = 20
    Private IsAutoPrint As Boolean
    ''' <summary>
    ''' As with dsMain, ReadOnly stops reassignment of the table but not changes to its rows.
    ''' </summary>
    Private ReadOnly dsDefinition As New dsApplication.SmallListsDataTable

    ''' <summary>
    ''' FactorRows is Nothing until an array is assigned, so indexing it before then throws a
    ''' NullReferenceException; FactorIndex starts at 0, the first element.
    ''' </summary>
    Private FactorRows() As AccFactorRow = Nothing
    Private FactorIndex As Integer = 0
    ''' <summary>
    ''' Created at declaration, so ActiveFactor is never Nothing, even before any factor is chosen.
    ''' </summary>
    Private ActiveFactor As New FactorDefinitionType

    ''' <summary>
    ''' Starts with three empty strings rather than Nothing, so Def(0) to Def(2) are valid and can
    ''' be read without null checks.
    ''' </summary>
    Private Def() As String = {"", "", ""}

    ''' <summary>
    ''' Holds two entries, each a single long string whose fields are separated by commas, with some
    ''' fields split further by semicolons.
    ''' </summary>
    Private ReadOnly DefaultDef() As String = New String() {
        "5242879,6;6;281;198,258;0;22;22,83;0;103;8,26;0;30;5,0;0;25;5,26;6;24;5,0;6;25;5,0;23;281;31,120;28;120;7,100;29;27;5,69;29;30;5,241;41;20;5,124;41;116;12,100;35;10;5,56;35;43;5,43;35;16;5,0;35;42;5,100;41;25;5,0;41;99;5,100;47;25;5,0;47;99;5,0;54;281;30,240;60;40;5,120;59;120;7,100;60;27;5,69;60;30;5,240;72;11;5,120;72;120;11,100;66;10;5,56;66;43;5,43;66;10;5,0;66;42;5,100;72;25;5,0;72;99;5,100;78;25;5,0;78;99;5,0;84;281;65,13,7,33,20,15,20,81,29,0;149;281;21,42,6;191;9;10,0;191;5;10,42;156;50;7,0;156;42;7,42;163;50;7,0;163;42;7,245;151;24;10,144;151;100;10,76;160;205;10,261;170;20;8,0;170;261;8,0;180;140;20,141;180;140;20,B Titr;14;Bold;Point;1,B Nazanin;10;Bold;Point;1,B Koodak;10;Bold;Point;1,Segoe UI;11.25;Bold;Point;178,B Koodak;12;Bold;Point;1,B Koodak;12;Bold;Point;1,Segoe UI;9.75;Bold;Point;178,B Koodak;12;Bold;Point;1,B Koodak;12;Bold;Point;1,B Koodak;12;Bold;Point;1,B Koodak;14;Bold;Point;1,B Koodak;12;Bold;Point;1,B Koodak;14;Bold;Point;1,B Koodak;14;Bold;Point;1,Segoe UI;12;Bold;Point;178,B Koodak;12;Bold;Point;1,,,42;187;5;10,1;187;5;10,42;149;50;7,0;149;42;7,33,20,33,20,16;183;5;10,7;183;5;10,297,210,0,0,0,0,0,43;29;25;5,12;29;30;5,241;35;20;5,210;35;30;5,43;60;25;5,12;60;30;5,240;66;20;5,210;66;30;5,241;29;40;5,90;151;50;10,-984833,/,True,42;153;50;10,1;153;41;10,-1644806,0,220;0;35;5,165;0;55;5,123;10;22;5,104;15;55;5,220;18;35;5,165;18;55;5,220;12;35;5,195;12;25;5,220;6;35;5,165;6;55;5,49;12;32;2,80;10;42;5,26;12;30;5,0;12;25;5,26;18;22;5,0;18;25;5,",
        "5242879,6;6;281;198,258;0;22;22,83;0;103;8,26;0;30;5,0;0;25;5,26;6;24;5,0;6;25;5,0;23;281;31,120;28;120;7,100;29;27;5,69;29;30;5,241;41;20;5,124;41;116;12,100;35;10;5,56;35;43;5,43;35;16;5,0;35;42;5,100;41;25;5,0;41;99;5,100;47;25;5,0;47;99;5,0;54;281;30,240;60;40;5,120;59;120;7,100;60;27;5,69;60;30;5,240;72;11;5,120;72;120;11,100;66;10;5,56;66;43;5,43;66;10;5,0;66;42;5,100;72;25;5,0;72;99;5,100;78;25;5,0;78;99;5,0;84;281;65,13,7,33,20,15,20,81,29,0;149;281;21,42,6;191;9;10,0;191;5;10,42;156;50;7,0;156;42;7,42;163;50;7,0;163;42;7,245;151;24;10,144;151;100;10,76;160;205;10,261;170;20;8,0;170;261;8,0;180;140;20,141;180;140;20,B Titr;14;Bold;Point;1,B Nazanin;10;Bold;Point;1,B Koodak;10;Bold;Point;1,Segoe UI;11.25;Bold;Point;178,B Koodak;12;Bold;Point;1,B Koodak;12;Bold;Point;1,Segoe UI;9.75;Bold;Point;178,B Koodak;12;Bold;Point;1,B Koodak;12;Bold;Point;1,B Koodak;12;Bold;Point;1,B Koodak;14;Bold;Point;1,B Koodak;12;Bold;Point;1,B Koodak;14;Bold;Point;1,B Koodak;14;Bold;Point;1,Segoe UI;12;Bold;Point;178,B Koodak;12;Bold;Point;1,,,42;187;5;10,1;187;5;10,42;149;50;7,0;149;42;7,33,20,33,20,16;183;5;10,7;183;5;10,297,210,0,0,0,0,0,43;29;25;5,12;29;30;5,241;35;20;5,210;35;30;5,43;60;25;5,12;60;30;5,240;66;20;5,210;66;30;5,241;29;40;5,90;151;50;10,-984833,/,True,42;153;50;10,1;153;41;10,-1644806,0,220;0;35;5,165;0;55;5,123;10;22;5,104;15;55;5,220;18;35;5,165;18;55;5,220;12;35;5,195;12;25;5,220;6;35;5,165;6;55;5,49;12;32;2,80;10;42;5,26;12;30;5,0;12;25;5,26;18;22;5,0;18;25;5,"}

    ''' <summary>
    ''' Both range fields start empty rather than Nothing, so string operations on them need no null
    ''' check.
    ''' </summary>
    Private CreatedFrom As String = String.Empty
    Private CreatedTo As String = String.Empty

    Private TaxIns As String = String.Empty
    Private TaxStatus As String = String.Empty
    Private IrNumber As Long = 0
    Private Paper As New Size(210, 148)
    ''' <summary>
    ''' Text drawn with this format is laid out right to left.
    ''' </summary>
    Private StrFormat As New StringFormat(StringFormatFlags.DirectionRightToLeft)
    ''' <summary>
    ''' These brushes and pens live as long as the form and are reused for every paint instead of
    ''' being created per draw; only MyPen is replaced by DrawItems to suit the print format.
    ''' </summary>
    Private ReadOnly Brsh As New SolidBrush(Color.Black)
    Private ReadOnly GrayBrsh As New SolidBrush(Color.LightGray)
    Private MyPen As New Pen(Color.Black, 0.5)
    Private ReadOnly ActivePen As New Pen(Color.Maroon, 1)
    Private _IsScreen As Boolean = False
    ''' <summary>
    ''' Each image has its own stream field beside it; an image that GDI+ creates from a stream
    ''' needs that stream to stay open while the image is in use.
    ''' </summary>
    Private SignPictureBytes As MemoryStream = Nothing
    Private SignImage As Image = Nothing
    Private HeaderPictureBytes As MemoryStream = Nothing
    Private HeaderImage As Image = Nothing
    Private LogoPictureBytes As MemoryStream = Nothing
    Private logoImage As Image = Nothing

    Public ActiveItem As ActiveItems
    Private MouseDownStart As Point
    Private AbortClick As Boolean = False
    Private Painting As Boolean = False
    Private BypassKey As Boolean = False
    Private ZoomRatio As Single = 1
    Private ReadOnly FontSelect As New FontDialog
    Private ActiveID As Long = 0

    ''' <summary>
    ''' Application.StartupPath has no trailing separator, so the backslash is added here and the
    ''' path ends in a FactorPrint entry inside the startup folder.
    ''' </summary>
    Private ReadOnly DefFilePath As String = Application.StartupPath + "\FactorPrint"

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
