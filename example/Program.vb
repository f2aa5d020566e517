Imports AccData
Imports AccWin.AccReports
Imports AccWin.AccTools
Imports AccWinData

''' <summary>
''' Opens the invoice print dialog the way the accounting program does:
'''   FactorPrintExample ID [ID ...]         print preview of the invoices
'''   FactorPrintExample print ID [ID ...]   print them straight away (AutoPrint)
'''   FactorPrintExample design TYPE [2]     print-layout designer for an invoice type (print series 2)
''' </summary>
Module Program

    <STAThread>
    Sub Main(args As String())
        Application.EnableVisualStyles()
        If args.Length >= 2 AndAlso args(0) = "design" Then
            Using f As New FactorPrintM
                f.ShowDialog(Nothing, True, CType(CInt(args(1)), AccTypes.FactorType), False, If(args.Length > 2, CLng(args(2)), 1))
            End Using
            Return
        End If
        Dim autoPrint = args.Length > 0 AndAlso args(0) = "print"
        Dim ds As New dsFactor
        Using fac As New Factor
            For Each id In args.Skip(If(autoPrint, 1, 0))
                fac.FindByID(CLng(id), ds)
            Next
        End Using
        If ds.AccFactor.Count = 0 Then
            Console.Error.WriteLine("No invoice found. Usage: FactorPrintExample ID [ID ...] | print ID [ID ...] | design TYPE [2]")
            Return
        End If
        Dim rows = ds.AccFactor.ToArray()
        Using f As New FactorPrintM
            f.ShowDialog(rows, CType(rows(0).Type, AccTypes.FactorType), autoPrint)
        End Using
    End Sub

End Module
