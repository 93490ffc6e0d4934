Public Class SupplierOptions

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        Dim impChoices As String() = New String() {"Address Line 1", "Address Line 2", "Town", "County", "Postcode", "Country"}

        'Programme opens with the Import choices from before....
        comboAddressField1.SelectedIndex = If(SupplierImport(0) < 0, -1, comboAddressField1.Items.IndexOf(impChoices(SupplierImport(0))))
        ' comboAddressField1's list serves all four boxes only while each holds the same six items in the
        ' same order.
        comboAddressField2.SelectedIndex = If(SupplierImport(1) < 0, -1, comboAddressField1.Items.IndexOf(impChoices(SupplierImport(1))))
        comboAddressField3.SelectedIndex = If(SupplierImport(2) < 0, -1, comboAddressField1.Items.IndexOf(impChoices(SupplierImport(2))))
        comboAddressField4.SelectedIndex = If(SupplierImport(3) < 0, -1, comboAddressField1.Items.IndexOf(impChoices(SupplierImport(3))))

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Saves the position of each box's text in its list (0 to 5, or -1 if nothing is chosen), which
    ''' the constructor reads back next time. Found from the text, as a choice made with the
    ''' keyboard under Mono leaves SelectedIndex at -1.
    ''' </summary>
    Private Sub butNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butNext.Click
        'On the close of the form....
        SupplierImport(0) = comboAddressField1.FindStringExact(comboAddressField1.Text)
        SupplierImport(1) = comboAddressField2.FindStringExact(comboAddressField2.Text)
        SupplierImport(2) = comboAddressField3.FindStringExact(comboAddressField3.Text)
        SupplierImport(3) = comboAddressField4.FindStringExact(comboAddressField4.Text)
        Me.Close()

    End Sub
End Class
