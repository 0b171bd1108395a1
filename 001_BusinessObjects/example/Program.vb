' A short caller of the BusinessObjects library: runs the one job that its first argument names.
'   prompt MESSAGE | order FILE.json | distance FILE.json
'   import CONNSTRING VALUES.txt | rmgcs CONNSTRING BEGIN END MERCHANTID | tax CONNSTRING
Module Program

    ''' <summary>
    ''' Main picks the job from args(0), so an empty argument list throws IndexOutOfRangeException
    ''' there, and a job name that matches no Case prints nothing.
    ''' </summary>
    Sub Main(ByVal args() As String)
        Dim json As New JavaScriptSerializer
        Select Case args(0)
            Case "prompt"
                Dim frm As New FrmTouchPrompts
                ' The prompt text is set on the form's child control named "Lbl", so it only shows
                ' if the form holds a control under exactly that name.
                frm.Controls("Lbl").Text = args(1)
                ' ShowDialog blocks until the form closes, and the DialogResult it returns is what
                ' gets printed.
                Console.WriteLine(frm.ShowDialog())
            Case "order"
                Dim order As Order = json.Deserialize(Of Order)(File.ReadAllText(args(1)))
                Console.WriteLine("Order {0}: {1} {2}", order.Number, order.Billing.First_name, order.Billing.Last_name)
                For Each item As OrderLineItem In order.Line_items
                    Console.WriteLine("  {0} x {1} = {2}", item.Quantity, item.Name, item.Total)
                Next
                Console.WriteLine("Total: {0}", order.Total)
            Case "distance"
                Dim response As GoogleResponse = json.Deserialize(Of GoogleResponse)(File.ReadAllText(args(1)))
                ' Only the first row's first element is read, which is the distance from the first
                ' origin to the first destination.
                Console.WriteLine("Distance: {0}", response.Rows(0).Elements(0).Distance.Text)
            Case "import"
                ' Call lets a method run on a newly built object in one statement; the instance is
                ' not kept.
                Call New clsWooCom(args(1)).Import(File.ReadAllText(args(2)))
                Console.WriteLine("Imported")
            Case "rmgcs"
                ' CDate parses the begin and end arguments with the current culture's date format.
                Console.WriteLine(New clsWooCom(args(1)).GetRMGCS(CDate(args(2)), CDate(args(3)), args(4)))
            Case "tax"
                Dim tax As ClsTax = New ClsTax(args(1)).GetTaxInfo
                Console.WriteLine("{0} {1}, {2} {3}, tax on tax {4}, no. {5}", tax.taxTax1Name, tax.taxTax1Rate,
                                  tax.taxTax2Name, tax.taxTax2Rate, tax.taxTaxOnTax, tax.taxTaxNo)
        End Select
    End Sub

End Module
