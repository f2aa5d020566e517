Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The program's settings, kept in AccConfig.xml beside the program: read by New (defaults when
''' the file is missing) and written by Save.
''' </summary>
Public Class AccConfigurationValues

    ''' <summary>
    ''' Each section starts at the defaults below. New replaces a section whole with the one read
    ''' from AccConfig.xml, and Save writes these same objects, so settings changed through them are
    ''' what the next Save stores.
    ''' </summary>
    Public Company As New CompanyType
    Public Factor As New ReportConfigType
    Public Visuals As New VisualsType

    ''' <summary>
    ''' XmlSerializer stores an enum by member name, so renaming a member stops older files from
    ''' loading; Standard (0) is the default of ReportConfigType.FactorFormat.
    ''' </summary>
    Public Enum FactorFormatType
        Standard
        PrePrinted
    End Enum

    ''' <summary>
    ''' Each field is one XML element under Company; an element missing from the file leaves the
    ''' value set here, so a file written before a field existed still loads with that field's
    ''' default.
    ''' </summary>
    Public Class CompanyType
        Public Address As String = ""
        Public FinancialCode As String = ""
        Public Tel As String = ""
        Public Fax As String = ""
        Public Email As String = ""
        Public Web As String = ""
        Public ShomShenas As String = ""
        Public PostalCode As String = ""
        Public PriceUnit As String = "ریال"
        Public TarikhShamsi As Boolean = True
        Public TarikhBaGharn As Boolean = True
    End Class

    Public Class VisualsType
        Public Background As New BackgroundType
    End Class

    ''' <summary>
    ''' Color1 takes the Windows Control colour at the moment the object is built; when a saved
    ''' value is read, the stored number is used instead, even if the theme has changed since.
    ''' </summary>
    Public Class BackgroundType
        ''' <summary>ARGB colour of the forms' background.</summary>
        Public Color1 As Integer = SystemColors.Control.ToArgb
    End Class

    ''' <summary>
    ''' How invoices print.
    ''' </summary>
    Public Class ReportConfigType
        Public FactorFormat As FactorFormatType = FactorFormatType.Standard
        Public UseNewTax As Boolean = True
        Public UseHaml As Boolean = False
        Public SellingType As Integer = 0
        Public Use2Unit As Boolean = False
        Public UniqueUnit As Boolean = False
        Public SellerName As String = ""
        Public PrintSeller As Boolean = True
        Public PrintSellerName As Boolean = True
        Public PrintSellerAddress As Boolean = True
        Public PrintSellerAccNo As Boolean = True
        Public PrintSellerTel As Boolean = True
        Public PrintSellerFax As Boolean = True
        Public PrintSellerEmail As Boolean = True
        Public PrintSellerLogo As Boolean = True
        Public PrintSellerBuyerAlone As Boolean = False
        Public SellerInRight As Boolean = False
        Public SellerEmailName As String = "پست الکترونیک:"
        Public SellerSiteName As String = "وب سایت:"
        Public BuyerEmailName As String = "پست الکترونیک:"
        Public BuyerSiteName As String = "وب سایت:"
        Public SellerSign As String = "مهر و امضای فروشنده"
        Public BuyerSign As String = "مهر و امضای خریدار"
        Public PrintSignBox As Boolean = True
        Public ShowSignAllPage As Boolean = False
        Public ShowSumAllPage As Boolean = False
        Public PrintFullPage As Boolean = False
        Public PrintSum As Boolean = True
        Public ShowPrePayment As Boolean = False
        Public AvarezAfterDiscont As Boolean = True
        Public PrintRial As Boolean = True
        Public PrintUserNumber As Boolean = False
        Public NumberLen As Integer = 0
        Public Decimals As Integer = 0
        ''' <summary>0 prints no goods code; 1 prints the part after the last dash; any other value the whole code.</summary>
        Public PrintAccCode As Integer = 0
        ''' <summary>0 account code, 1 IranCode, 2 StandardCode, 3 BarCode.</summary>
        Public PrintCodeType As Integer = 0
        Public PrintLastTitle As Boolean = False
        Public PrintAutoRowHeight As Boolean = False
        Public PrintForDarman As Boolean = False
        Public PrintFormNums As Boolean = False
        Public PrintTaxs As Boolean = False
        Public PrintRecCorners As Integer = 0
        Public PrintRecForAccNo As Boolean = False
        Public PrintRecForID As Boolean = False
        Public PrintRecForNumbers As Boolean = False
        Public PrintRecForPostCode As Boolean = False
        Public TrimLastDash As Boolean = False
        Public TrimLastBraces As Boolean = False
        ''' <summary>Bits: 1 print the buyer's balance, 2 before the description, 8 on its own line, 16 after this invoice.</summary>
        Public PrintBuyerRemainder As Integer = 0
        Public PrintBuyerRemCreditText As String = "مانده بستانکاری شما: «مبلغ»"
        Public PrintBuyerRemDebitText As String = "مانده بدهکاری شما: «مبلغ»"
        Public QRCode As String = ""
        Public FactorRightText As String = ""
        Public TitleText As String = "شرح کالا یا خدمات"
        Public ValueText As String = "مقدار"
        Public ItemHamlText As String = "اضافات"
        Public DimentionText As String = "ابعاد"
        Public WidthText As String = "عرض"
        Public LenghtText As String = "طول"
        Public HeightText As String = "ارتفاع"
        Public ZowjText As String = "زوج"
        Public MainUnitText As String = "واحد"
        ''' <summary>Per invoice type (AccTypes.FactorType): draw the watermark image or the type's name.</summary>
        Public ShowWatermakImage As Boolean() = New Boolean(9) {}
        ''' <summary>
        ''' Indexed like ShowWatermakImage: ten slots, 0 to 9, so each FactorType value up to
        ''' ProFactorBuy (8) has one, all False at first; an array read from the file replaces this
        ''' one and has the length stored there.
        ''' </summary>
        Public ShowWatermakText As Boolean() = New Boolean(9) {}
        Public WatermarkTransparency As Integer = 40
        Public WatermarkSize As Single = 3
        Public WatermarkDegre As Single = 30
    End Class

    ''' <summary>
    ''' The root of AccConfig.xml, whose element name comes from this class name; its fields start
    ''' as Nothing, so a file without a section fails New's check and that section keeps its
    ''' defaults.
    ''' </summary>
    Public Class Stored
        Public Company As CompanyType
        Public Factor As ReportConfigType
        Public Visuals As VisualsType
    End Class

    ''' <summary>
    ''' Resolved once per process from the program's folder, not the working directory, so every run
    ''' of the same program shares one file.
    ''' </summary>
    Private Shared ReadOnly FilePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AccConfig.xml")

    ''' <summary>
    ''' No file means every section keeps its defaults; a file that is not valid XML for Stored
    ''' makes Deserialize throw, and the exception leaves this constructor. SharedData.AppConfig
    ''' builds one instance, so the file is read when SharedData is first used.
    ''' </summary>
    Public Sub New()
        If Not File.Exists(FilePath) Then Exit Sub
        Using s = File.OpenRead(FilePath)
            Dim st = CType(New XmlSerializer(GetType(Stored)).Deserialize(s), Stored)
            If st.Company IsNot Nothing Then Company = st.Company
            If st.Factor IsNot Nothing Then Factor = st.Factor
            If st.Visuals IsNot Nothing Then Visuals = st.Visuals
        End Using
    End Sub

    ''' <summary>
    ''' Writes the settings. UserID names who saves them; one file serves every user here.
    ''' </summary>
    Public Sub Save(UserID As Integer)
        ' File.Create truncates an existing file, so the whole settings set is rewritten each time
        ' rather than merged with what was on disk.
        Using s = File.Create(FilePath)
            Call New XmlSerializer(GetType(Stored)).Serialize(s, New Stored With {.Company = Company, .Factor = Factor, .Visuals = Visuals})
        End Using
    End Sub

End Class
