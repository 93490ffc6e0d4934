Public Class SupplierOptions

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        Dim impChoices As String() = New String() {"Address Line 1", "Address Line 2", "Town", "County", "Postcode", "Country"}

        'Programme opens with the Import choices from before....
        UiComboBox1.SelectedIndex = UiComboBox1.Items.IndexOf(impChoices(SupplierImport(0)))
        ' UiComboBox1's list serves all four boxes only while each holds the same six items in the
        ' same order.
        UiComboBox2.SelectedIndex = UiComboBox1.Items.IndexOf(impChoices(SupplierImport(1)))
        UiComboBox3.SelectedIndex = UiComboBox1.Items.IndexOf(impChoices(SupplierImport(2)))
        UiComboBox4.SelectedIndex = UiComboBox1.Items.IndexOf(impChoices(SupplierImport(3)))

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Saves each box's position (0 to 5, or -1 if nothing is chosen), which the constructor reads
    ''' back next time.
    ''' </summary>
    Private Sub butNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butNext.Click
        'On the close of the form....
        SupplierImport(0) = UiComboBox1.SelectedIndex
        SupplierImport(1) = UiComboBox2.SelectedIndex
        SupplierImport(2) = UiComboBox3.SelectedIndex
        SupplierImport(3) = UiComboBox4.SelectedIndex
        Me.Close()

    End Sub
End Class
