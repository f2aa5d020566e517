''' <summary>
''' Types of the invoice print layout.
''' </summary>
Namespace DefinitionTools

    ''' <summary>
    ''' Print formats of a layout. eghtesadNovin (0) follows the settings (FactorFormat,
    ''' UseNewTax); pajoohesh, Qods and SafeGostar print without the tax columns.
    ''' </summary>
    Public Enum PrintFormats
        ''' <summary>
        ''' The values are explicit and skip 3 and 4, so a loop or range check from 0 to the count
        ''' of members would miss SafeGostar (5).
        ''' </summary>
        eghtesadNovin = 0
        pajoohesh = 1
        Qods = 2
        SafeGostar = 5
    End Enum

    ''' <summary>
    ''' One invoice print layout. Positions and sizes are millimetres inside the margin;
    ''' the form reads and writes the whole layout as one text (FormDefinition).
    ''' </summary>
    Public Class FactorDefinitionType

        ''' <summary>Fields of the stored text that no drawing reads; kept so they are written back.</summary>
        Public Reserved1 As String = ""
        ''' <summary>
        ''' Margin is itself a rectangle of the page; every other box of the layout is measured from
        ''' its inside edge, so moving Margin shifts them all together.
        ''' </summary>
        Public Margin As Rectangle
        ''' <summary>
        ''' Every Rectangle field starts as Rectangle.Empty (0, 0, 0, 0) and every Integer width as
        ''' 0, so a box the layout never sets has no size.
        ''' </summary>
        Public LogoLoc As Rectangle
        Public TitleLoc As Rectangle
        Public NumberLblLoc As Rectangle
        Public NumberLoc As Rectangle
        Public DateLblLoc As Rectangle
        Public DateLoc As Rectangle
        Public SellerLoc As Rectangle
        Public SellerTitleLoc As Rectangle
        Public SellerFinancialCodeLblLoc As Rectangle
        Public SellerFinancialCodeLoc As Rectangle
        Public SellerAddressLblLoc As Rectangle
        Public SellerAddressLoc As Rectangle
        Public SellerTelLblLoc As Rectangle
        Public SellerTelLoc As Rectangle
        Public SellerFaxLblLoc As Rectangle
        Public SellerFaxLoc As Rectangle
        Public SellerEmailLblLoc As Rectangle
        Public SellerEmailLoc As Rectangle
        Public SellerWebLblLoc As Rectangle
        Public SellerWebLoc As Rectangle
        ''' <summary>
        ''' The Buyer fields mirror the Seller ones name for name, except that SellerTitleLblLoc
        ''' sits near the end while BuyerTitleLblLoc is here, and the Shenas and Posti pairs of both
        ''' sides come later, so a change to one side usually has a counterpart in two places on the
        ''' other.
        ''' </summary>
        Public BuyerLoc As Rectangle
        Public BuyerTitleLblLoc As Rectangle
        Public BuyerTitleLoc As Rectangle
        Public BuyerFinancialCodeLblLoc As Rectangle
        Public BuyerFinancialCodeLoc As Rectangle
        Public BuyerAddressLblLoc As Rectangle
        Public BuyerAddressLoc As Rectangle
        Public BuyerTelLblLoc As Rectangle
        Public BuyerTelLoc As Rectangle
        Public BuyerFaxLblLoc As Rectangle
        Public BuyerFaxLoc As Rectangle
        Public BuyerEmailLblLoc As Rectangle
        Public BuyerEmailLoc As Rectangle
        Public BuyerWebLblLoc As Rectangle
        Public BuyerWebLoc As Rectangle
        Public DetailLoc As Rectangle
        ''' <summary>
        ''' Rectangle and these Integers hold whole numbers only, so no position or size in the
        ''' layout can be finer than one millimetre.
        ''' </summary>
        Public DetailTitleHeight As Integer
        Public ItemHeight As Integer
        Public TotalPriceWidth As Integer
        Public NetPriceWidth As Integer
        Public UnitWidth As Integer
        Public ValueWidth As Integer
        Public DescriptionWidth As Integer
        Public CodeWidth As Integer
        Public SummaryLoc As Rectangle
        ''' <summary>X of the divider inside the summary box.</summary>
        Public SumWidth As Integer
        Public AvarezLblLoc As Rectangle
        Public AvarezLoc As Rectangle
        Public DiscontLblLoc As Rectangle
        Public DiscontLoc As Rectangle
        Public PayableLblLoc As Rectangle
        Public PayableLoc As Rectangle
        Public SellTypeLblLoc As Rectangle
        Public SellTypeLoc As Rectangle
        Public PayableAlphabetLoc As Rectangle
        Public DescriptionLblLoc As Rectangle
        Public DescriptionLoc As Rectangle
        Public SellerSignLoc As Rectangle
        Public BuyerSignLoc As Rectangle
        ''' <summary>
        ''' Each new layout creates sixteen separate Tahoma 10-point fonts, points being Font's
        ''' default unit; none are shared, so changing one field's font leaves the others as they
        ''' are.
        ''' </summary>
        Public TitleFont As Font = New Font("Tahoma", 10)
        Public LableFont As Font = New Font("Tahoma", 10)
        Public ValueFont As Font = New Font("Tahoma", 10)
        Public VerticalTitleFont As Font = New Font("Tahoma", 10)
        Public SellerNameFont As Font = New Font("Tahoma", 10)
        Public BuyerNameFont As Font = New Font("Tahoma", 10)
        Public SummaryTextFont As Font = New Font("Tahoma", 10)
        Public SummaryDigitFont As Font = New Font("Tahoma", 10)
        Public PayableTextFont As Font = New Font("Tahoma", 10)
        Public PayableDigitFont As Font = New Font("Tahoma", 10)
        Public PayableAlphabetFont As Font = New Font("Tahoma", 10)
        Public DescriptionLblFont As Font = New Font("Tahoma", 10)
        Public DescriptionFont As Font = New Font("Tahoma", 10)
        Public DetailTitleFont As Font = New Font("Tahoma", 10)
        Public DetailTextFont As Font = New Font("Tahoma", 10)
        Public DetailDigitFont As Font = New Font("Tahoma", 10)
        ''' <summary>Path of a background image drawn over the whole page in preview.</summary>
        Public FactorImage As String = ""
        Public Reserved2 As String = ""
        Public HamlLblLoc As Rectangle
        Public HamlLoc As Rectangle
        Public SumLblLoc As Rectangle
        Public SumLoc As Rectangle
        Public GrandTotalWidth As Integer
        Public MaliatAvarezWidth As Integer
        Public DiscontTotalWidth As Integer
        Public DiscontWidth As Integer
        Public DiscontTotalLblLoc As Rectangle
        Public DiscontTotalLoc As Rectangle
        Public ZowjKolWidth As Integer
        Public ZowjInUnitLineWidth As Integer
        Public WidthWidth As Integer
        Public LenghtWidth As Integer
        Public HeighWidth As Integer
        Public SellerShenasLblLoc As Rectangle
        Public SellerShenasLoc As Rectangle
        Public SellerPostiLblLoc As Rectangle
        Public SellerPostiLoc As Rectangle
        Public BuyerShenasLblLoc As Rectangle
        Public BuyerShenasLoc As Rectangle
        Public BuyerPostiLblLoc As Rectangle
        Public BuyerPostiLoc As Rectangle
        Public SellerTitleLblLoc As Rectangle
        Public ValueSumLoc As Rectangle
        ''' <summary>
        ''' Declared as Brush, so any kind of brush fits; the default is a new AliceBlue SolidBrush
        ''' per layout, as EvenBackground is a Lavender one.
        ''' </summary>
        Public SellerBackground As Brush = New SolidBrush(Color.AliceBlue)
        ''' <summary>
        ''' DateSeparator and PrintCentury belong to the layout, so two layouts can print the same
        ''' date differently.
        ''' </summary>
        Public DateSeparator As String = "/"
        Public PrintCentury As Boolean = True
        Public PrePayLblLoc As Rectangle
        Public PrePayLoc As Rectangle
        Public EvenBackground As Brush = New SolidBrush(Color.Lavender)
        ''' <summary>
        ''' Starting at eghtesadNovin, a new layout follows FactorFormat and UseNewTax from
        ''' SharedData.AppConfig.Factor until another format is set.
        ''' </summary>
        Public PrintFormat As PrintFormats = PrintFormats.eghtesadNovin
        Public TaxStatusLblLoc As Rectangle
        Public TaxStatusLoc As Rectangle
        Public TaxidLblLoc As Rectangle
        Public TaxidLoc As Rectangle
        Public IrTaxidLblLoc As Rectangle
        Public IrTaxidLoc As Rectangle
        Public IrTaxNumLblLoc As Rectangle
        Public IrTaxNumLoc As Rectangle
        Public TaxRefLblLoc As Rectangle
        Public TaxRefLoc As Rectangle
        Public TaxFormTypeLblLoc As Rectangle
        Public TaxFormTypeLoc As Rectangle
        Public TolidAzLblLoc As Rectangle
        Public TolidAzLoc As Rectangle
        Public TolidLblLoc As Rectangle
        Public TolidLoc As Rectangle
        Public DetailHamlWidth As Integer
        ''' <summary>
        ''' The four image fields are Nothing until set, unlike the text and font fields, so
        ''' anything drawing from them must treat Nothing as no image.
        ''' </summary>
        Public HeaderImg As Byte()
        Public SellerSignImg As Byte()
        Public LogoImg As Byte()
        Public WatermarkImg As Byte()
    End Class

End Namespace
