<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.groupImportOptions = New System.Windows.Forms.GroupBox()
        Me.chkMenus = New System.Windows.Forms.CheckBox()
        Me.comboTill = New System.Windows.Forms.ComboBox()
        Me.chkStocks = New System.Windows.Forms.CheckBox()
        Me.chkPostsale = New System.Windows.Forms.CheckBox()
        Me.chkEnquiry = New System.Windows.Forms.CheckBox()
        Me.chkChargeSheets = New System.Windows.Forms.CheckBox()
        Me.chkChalkboard = New System.Windows.Forms.CheckBox()
        Me.chkCustomerGroup = New System.Windows.Forms.CheckBox()
        Me.butNone = New System.Windows.Forms.Button()
        Me.butAll = New System.Windows.Forms.Button()
        Me.chkCustomer = New System.Windows.Forms.CheckBox()
        Me.chkCustDisp = New System.Windows.Forms.CheckBox()
        Me.chkReceipt = New System.Windows.Forms.CheckBox()
        Me.chkTender = New System.Windows.Forms.CheckBox()
        Me.chkLoyalty = New System.Windows.Forms.CheckBox()
        Me.chkCommission = New System.Windows.Forms.CheckBox()
        Me.chkExchange = New System.Windows.Forms.CheckBox()
        Me.chkReason = New System.Windows.Forms.CheckBox()
        Me.chkHotcode = New System.Windows.Forms.CheckBox()
        Me.chkLocation = New System.Windows.Forms.CheckBox()
        Me.chkOperator = New System.Windows.Forms.CheckBox()
        Me.chkMixMatch = New System.Windows.Forms.CheckBox()
        Me.chkOpen = New System.Windows.Forms.CheckBox()
        Me.chkStock = New System.Windows.Forms.CheckBox()
        Me.chkScreen = New System.Windows.Forms.CheckBox()
        Me.chkCondiment = New System.Windows.Forms.CheckBox()
        Me.chkShifts = New System.Windows.Forms.CheckBox()
        Me.chkUnits = New System.Windows.Forms.CheckBox()
        Me.chkQuestion = New System.Windows.Forms.CheckBox()
        Me.chkTax = New System.Windows.Forms.CheckBox()
        Me.chkSuppliers = New System.Windows.Forms.CheckBox()
        Me.chkDepartments = New System.Windows.Forms.CheckBox()
        Me.chkGroups = New System.Windows.Forms.CheckBox()
        Me.editPath = New System.Windows.Forms.TextBox()
        Me.UiGroupBox2 = New System.Windows.Forms.GroupBox()
        Me.comboDatabase = New System.Windows.Forms.ComboBox()
        Me.comboServers = New System.Windows.Forms.ComboBox()
        Me.butTest = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkTrusted = New System.Windows.Forms.CheckBox()
        Me.groupAuthentication = New System.Windows.Forms.GroupBox()
        Me.textPassword = New System.Windows.Forms.TextBox()
        Me.textUsername = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.butExit = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.butNext = New System.Windows.Forms.Button()
        Me.butBrowse = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.groupImportOptions.SuspendLayout()
        Me.UiGroupBox2.SuspendLayout()
        Me.groupAuthentication.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Location = New System.Drawing.Point(9, 549)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(451, 16)
        Me.lblVersion.TabIndex = 9
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'groupImportOptions
        '
        Me.groupImportOptions.BackColor = System.Drawing.Color.Transparent
        Me.groupImportOptions.Controls.Add(Me.chkMenus)
        Me.groupImportOptions.Controls.Add(Me.comboTill)
        Me.groupImportOptions.Controls.Add(Me.chkStocks)
        Me.groupImportOptions.Controls.Add(Me.chkPostsale)
        Me.groupImportOptions.Controls.Add(Me.chkEnquiry)
        Me.groupImportOptions.Controls.Add(Me.chkChargeSheets)
        Me.groupImportOptions.Controls.Add(Me.chkChalkboard)
        Me.groupImportOptions.Controls.Add(Me.chkCustomerGroup)
        Me.groupImportOptions.Controls.Add(Me.butNone)
        Me.groupImportOptions.Controls.Add(Me.butAll)
        Me.groupImportOptions.Controls.Add(Me.chkCustomer)
        Me.groupImportOptions.Controls.Add(Me.chkCustDisp)
        Me.groupImportOptions.Controls.Add(Me.chkReceipt)
        Me.groupImportOptions.Controls.Add(Me.chkTender)
        Me.groupImportOptions.Controls.Add(Me.chkLoyalty)
        Me.groupImportOptions.Controls.Add(Me.chkCommission)
        Me.groupImportOptions.Controls.Add(Me.chkExchange)
        Me.groupImportOptions.Controls.Add(Me.chkReason)
        Me.groupImportOptions.Controls.Add(Me.chkHotcode)
        Me.groupImportOptions.Controls.Add(Me.chkLocation)
        Me.groupImportOptions.Controls.Add(Me.chkOperator)
        Me.groupImportOptions.Controls.Add(Me.chkMixMatch)
        Me.groupImportOptions.Controls.Add(Me.chkOpen)
        Me.groupImportOptions.Controls.Add(Me.chkStock)
        Me.groupImportOptions.Controls.Add(Me.chkScreen)
        Me.groupImportOptions.Controls.Add(Me.chkCondiment)
        Me.groupImportOptions.Controls.Add(Me.chkShifts)
        Me.groupImportOptions.Controls.Add(Me.chkUnits)
        Me.groupImportOptions.Controls.Add(Me.chkQuestion)
        Me.groupImportOptions.Controls.Add(Me.chkTax)
        Me.groupImportOptions.Controls.Add(Me.chkSuppliers)
        Me.groupImportOptions.Controls.Add(Me.chkDepartments)
        Me.groupImportOptions.Controls.Add(Me.chkGroups)
        Me.groupImportOptions.Location = New System.Drawing.Point(12, 261)
        Me.groupImportOptions.Name = "groupImportOptions"
        Me.groupImportOptions.Size = New System.Drawing.Size(448, 234)
        Me.groupImportOptions.TabIndex = 4
        Me.groupImportOptions.TabStop = False
        Me.groupImportOptions.Text = "Import Options"
        '
        'chkMenus
        '
        Me.chkMenus.AutoSize = True
        Me.chkMenus.BackColor = System.Drawing.Color.Transparent
        Me.chkMenus.Location = New System.Drawing.Point(358, 114)
        Me.chkMenus.Name = "chkMenus"
        Me.chkMenus.Size = New System.Drawing.Size(58, 17)
        Me.chkMenus.TabIndex = 22
        Me.chkMenus.Text = "Menus"
        Me.chkMenus.UseVisualStyleBackColor = False
        '
        'comboTill
        '
        Me.comboTill.FormattingEnabled = True
        Me.comboTill.Location = New System.Drawing.Point(29, 207)
        Me.comboTill.Name = "comboTill"
        Me.comboTill.Size = New System.Drawing.Size(390, 21)
        Me.comboTill.TabIndex = 32
        '
        'chkStocks
        '
        Me.chkStocks.AutoSize = True
        Me.chkStocks.BackColor = System.Drawing.Color.Transparent
        Me.chkStocks.Location = New System.Drawing.Point(331, 188)
        Me.chkStocks.Name = "chkStocks"
        Me.chkStocks.Size = New System.Drawing.Size(88, 17)
        Me.chkStocks.TabIndex = 31
        Me.chkStocks.Text = "Stock Levels"
        Me.chkStocks.UseVisualStyleBackColor = False
        '
        'chkPostsale
        '
        Me.chkPostsale.AutoSize = True
        Me.chkPostsale.BackColor = System.Drawing.Color.Transparent
        Me.chkPostsale.Location = New System.Drawing.Point(119, 114)
        Me.chkPostsale.Name = "chkPostsale"
        Me.chkPostsale.Size = New System.Drawing.Size(123, 17)
        Me.chkPostsale.TabIndex = 21
        Me.chkPostsale.Text = "Post Sale Comments"
        Me.chkPostsale.UseVisualStyleBackColor = False
        '
        'chkEnquiry
        '
        Me.chkEnquiry.AutoSize = True
        Me.chkEnquiry.BackColor = System.Drawing.Color.Transparent
        Me.chkEnquiry.Location = New System.Drawing.Point(12, 114)
        Me.chkEnquiry.Name = "chkEnquiry"
        Me.chkEnquiry.Size = New System.Drawing.Size(98, 17)
        Me.chkEnquiry.TabIndex = 20
        Me.chkEnquiry.Text = "Enquiry Display"
        Me.chkEnquiry.UseVisualStyleBackColor = False
        '
        'chkChargeSheets
        '
        Me.chkChargeSheets.AutoSize = True
        Me.chkChargeSheets.BackColor = System.Drawing.Color.Transparent
        Me.chkChargeSheets.Location = New System.Drawing.Point(124, 188)
        Me.chkChargeSheets.Name = "chkChargeSheets"
        Me.chkChargeSheets.Size = New System.Drawing.Size(96, 17)
        Me.chkChargeSheets.TabIndex = 30
        Me.chkChargeSheets.Text = "Charge Sheets"
        Me.chkChargeSheets.UseVisualStyleBackColor = False
        '
        'chkChalkboard
        '
        Me.chkChalkboard.AutoSize = True
        Me.chkChalkboard.BackColor = System.Drawing.Color.Transparent
        Me.chkChalkboard.Location = New System.Drawing.Point(29, 188)
        Me.chkChalkboard.Name = "chkChalkboard"
        Me.chkChalkboard.Size = New System.Drawing.Size(80, 17)
        Me.chkChalkboard.TabIndex = 29
        Me.chkChalkboard.Text = "Chalkboard"
        Me.chkChalkboard.UseVisualStyleBackColor = False
        '
        'chkCustomerGroup
        '
        Me.chkCustomerGroup.AutoSize = True
        Me.chkCustomerGroup.BackColor = System.Drawing.Color.Transparent
        Me.chkCustomerGroup.Location = New System.Drawing.Point(225, 94)
        Me.chkCustomerGroup.Name = "chkCustomerGroup"
        Me.chkCustomerGroup.Size = New System.Drawing.Size(107, 17)
        Me.chkCustomerGroup.TabIndex = 18
        Me.chkCustomerGroup.Text = "Customer Groups"
        Me.chkCustomerGroup.UseVisualStyleBackColor = False
        '
        'butNone
        '
        Me.butNone.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.butNone.Location = New System.Drawing.Point(239, 132)
        Me.butNone.Name = "butNone"
        Me.butNone.Size = New System.Drawing.Size(153, 26)
        Me.butNone.TabIndex = 24
        Me.butNone.Text = "SELECT NONE"
        Me.butNone.UseVisualStyleBackColor = False
        '
        'butAll
        '
        Me.butAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.butAll.Location = New System.Drawing.Point(57, 132)
        Me.butAll.Name = "butAll"
        Me.butAll.Size = New System.Drawing.Size(153, 26)
        Me.butAll.TabIndex = 23
        Me.butAll.Text = "SELECT ALL"
        Me.butAll.UseVisualStyleBackColor = False
        '
        'chkCustomer
        '
        Me.chkCustomer.AutoSize = True
        Me.chkCustomer.BackColor = System.Drawing.Color.Transparent
        Me.chkCustomer.Location = New System.Drawing.Point(358, 94)
        Me.chkCustomer.Name = "chkCustomer"
        Me.chkCustomer.Size = New System.Drawing.Size(75, 17)
        Me.chkCustomer.TabIndex = 19
        Me.chkCustomer.Text = "Customers"
        Me.chkCustomer.UseVisualStyleBackColor = False
        '
        'chkCustDisp
        '
        Me.chkCustDisp.AutoSize = True
        Me.chkCustDisp.BackColor = System.Drawing.Color.Transparent
        Me.chkCustDisp.Location = New System.Drawing.Point(12, 94)
        Me.chkCustDisp.Name = "chkCustDisp"
        Me.chkCustDisp.Size = New System.Drawing.Size(97, 17)
        Me.chkCustDisp.TabIndex = 16
        Me.chkCustDisp.Text = "Customer Disp."
        Me.chkCustDisp.UseVisualStyleBackColor = False
        '
        'chkReceipt
        '
        Me.chkReceipt.AutoSize = True
        Me.chkReceipt.BackColor = System.Drawing.Color.Transparent
        Me.chkReceipt.Location = New System.Drawing.Point(331, 165)
        Me.chkReceipt.Name = "chkReceipt"
        Me.chkReceipt.Size = New System.Drawing.Size(63, 17)
        Me.chkReceipt.TabIndex = 28
        Me.chkReceipt.Text = "Receipt"
        Me.chkReceipt.UseVisualStyleBackColor = False
        '
        'chkTender
        '
        Me.chkTender.AutoSize = True
        Me.chkTender.BackColor = System.Drawing.Color.Transparent
        Me.chkTender.Location = New System.Drawing.Point(358, 75)
        Me.chkTender.Name = "chkTender"
        Me.chkTender.Size = New System.Drawing.Size(65, 17)
        Me.chkTender.TabIndex = 15
        Me.chkTender.Text = "Tenders"
        Me.chkTender.UseVisualStyleBackColor = False
        '
        'chkLoyalty
        '
        Me.chkLoyalty.AutoSize = True
        Me.chkLoyalty.BackColor = System.Drawing.Color.Transparent
        Me.chkLoyalty.Location = New System.Drawing.Point(119, 94)
        Me.chkLoyalty.Name = "chkLoyalty"
        Me.chkLoyalty.Size = New System.Drawing.Size(96, 17)
        Me.chkLoyalty.TabIndex = 17
        Me.chkLoyalty.Text = "Loyalty Profiles"
        Me.chkLoyalty.UseVisualStyleBackColor = False
        '
        'chkCommission
        '
        Me.chkCommission.AutoSize = True
        Me.chkCommission.BackColor = System.Drawing.Color.Transparent
        Me.chkCommission.Location = New System.Drawing.Point(118, 75)
        Me.chkCommission.Name = "chkCommission"
        Me.chkCommission.Size = New System.Drawing.Size(81, 17)
        Me.chkCommission.TabIndex = 13
        Me.chkCommission.Text = "Commission"
        Me.chkCommission.UseVisualStyleBackColor = False
        '
        'chkExchange
        '
        Me.chkExchange.AutoSize = True
        Me.chkExchange.BackColor = System.Drawing.Color.Transparent
        Me.chkExchange.Location = New System.Drawing.Point(225, 75)
        Me.chkExchange.Name = "chkExchange"
        Me.chkExchange.Size = New System.Drawing.Size(112, 17)
        Me.chkExchange.TabIndex = 14
        Me.chkExchange.Text = "Foreign Exchange"
        Me.chkExchange.UseVisualStyleBackColor = False
        '
        'chkReason
        '
        Me.chkReason.AutoSize = True
        Me.chkReason.BackColor = System.Drawing.Color.Transparent
        Me.chkReason.Location = New System.Drawing.Point(11, 75)
        Me.chkReason.Name = "chkReason"
        Me.chkReason.Size = New System.Drawing.Size(68, 17)
        Me.chkReason.TabIndex = 12
        Me.chkReason.Text = "Reasons"
        Me.chkReason.UseVisualStyleBackColor = False
        '
        'chkHotcode
        '
        Me.chkHotcode.AutoSize = True
        Me.chkHotcode.BackColor = System.Drawing.Color.Transparent
        Me.chkHotcode.Location = New System.Drawing.Point(358, 56)
        Me.chkHotcode.Name = "chkHotcode"
        Me.chkHotcode.Size = New System.Drawing.Size(72, 17)
        Me.chkHotcode.TabIndex = 11
        Me.chkHotcode.Text = "Hotcodes"
        Me.chkHotcode.UseVisualStyleBackColor = False
        '
        'chkLocation
        '
        Me.chkLocation.AutoSize = True
        Me.chkLocation.BackColor = System.Drawing.Color.Transparent
        Me.chkLocation.Location = New System.Drawing.Point(358, 37)
        Me.chkLocation.Name = "chkLocation"
        Me.chkLocation.Size = New System.Drawing.Size(72, 17)
        Me.chkLocation.TabIndex = 7
        Me.chkLocation.Text = "Locations"
        Me.chkLocation.UseVisualStyleBackColor = False
        '
        'chkOperator
        '
        Me.chkOperator.AutoSize = True
        Me.chkOperator.BackColor = System.Drawing.Color.Transparent
        Me.chkOperator.Location = New System.Drawing.Point(124, 165)
        Me.chkOperator.Name = "chkOperator"
        Me.chkOperator.Size = New System.Drawing.Size(72, 17)
        Me.chkOperator.TabIndex = 26
        Me.chkOperator.Text = "Operators"
        Me.chkOperator.UseVisualStyleBackColor = False
        '
        'chkMixMatch
        '
        Me.chkMixMatch.AutoSize = True
        Me.chkMixMatch.BackColor = System.Drawing.Color.Transparent
        Me.chkMixMatch.Location = New System.Drawing.Point(222, 165)
        Me.chkMixMatch.Name = "chkMixMatch"
        Me.chkMixMatch.Size = New System.Drawing.Size(97, 17)
        Me.chkMixMatch.TabIndex = 27
        Me.chkMixMatch.Text = "Mix And Match"
        Me.chkMixMatch.UseVisualStyleBackColor = False
        '
        'chkOpen
        '
        Me.chkOpen.AutoSize = True
        Me.chkOpen.BackColor = System.Drawing.Color.Transparent
        Me.chkOpen.Location = New System.Drawing.Point(225, 37)
        Me.chkOpen.Name = "chkOpen"
        Me.chkOpen.Size = New System.Drawing.Size(127, 17)
        Me.chkOpen.TabIndex = 6
        Me.chkOpen.Text = "Open Price Barcodes"
        Me.chkOpen.UseVisualStyleBackColor = False
        '
        'chkStock
        '
        Me.chkStock.AutoSize = True
        Me.chkStock.BackColor = System.Drawing.Color.Transparent
        Me.chkStock.Location = New System.Drawing.Point(358, 19)
        Me.chkStock.Name = "chkStock"
        Me.chkStock.Size = New System.Drawing.Size(82, 17)
        Me.chkStock.TabIndex = 3
        Me.chkStock.Text = "Stock Items"
        Me.chkStock.UseVisualStyleBackColor = False
        '
        'chkScreen
        '
        Me.chkScreen.AutoSize = True
        Me.chkScreen.BackColor = System.Drawing.Color.Transparent
        Me.chkScreen.Location = New System.Drawing.Point(29, 165)
        Me.chkScreen.Name = "chkScreen"
        Me.chkScreen.Size = New System.Drawing.Size(65, 17)
        Me.chkScreen.TabIndex = 25
        Me.chkScreen.Text = "Screens"
        Me.chkScreen.UseVisualStyleBackColor = False
        '
        'chkCondiment
        '
        Me.chkCondiment.AutoSize = True
        Me.chkCondiment.BackColor = System.Drawing.Color.Transparent
        Me.chkCondiment.Location = New System.Drawing.Point(225, 56)
        Me.chkCondiment.Name = "chkCondiment"
        Me.chkCondiment.Size = New System.Drawing.Size(81, 17)
        Me.chkCondiment.TabIndex = 10
        Me.chkCondiment.Text = "Condiments"
        Me.chkCondiment.UseVisualStyleBackColor = False
        '
        'chkShifts
        '
        Me.chkShifts.AutoSize = True
        Me.chkShifts.BackColor = System.Drawing.Color.Transparent
        Me.chkShifts.Location = New System.Drawing.Point(225, 19)
        Me.chkShifts.Name = "chkShifts"
        Me.chkShifts.Size = New System.Drawing.Size(79, 17)
        Me.chkShifts.TabIndex = 2
        Me.chkShifts.Text = "Price Shifts"
        Me.chkShifts.UseVisualStyleBackColor = False
        '
        'chkUnits
        '
        Me.chkUnits.AutoSize = True
        Me.chkUnits.BackColor = System.Drawing.Color.Transparent
        Me.chkUnits.Location = New System.Drawing.Point(118, 56)
        Me.chkUnits.Name = "chkUnits"
        Me.chkUnits.Size = New System.Drawing.Size(79, 17)
        Me.chkUnits.TabIndex = 9
        Me.chkUnits.Text = "Sales Units"
        Me.chkUnits.UseVisualStyleBackColor = False
        '
        'chkQuestion
        '
        Me.chkQuestion.AutoSize = True
        Me.chkQuestion.BackColor = System.Drawing.Color.Transparent
        Me.chkQuestion.Location = New System.Drawing.Point(118, 37)
        Me.chkQuestion.Name = "chkQuestion"
        Me.chkQuestion.Size = New System.Drawing.Size(73, 17)
        Me.chkQuestion.TabIndex = 5
        Me.chkQuestion.Text = "Questions"
        Me.chkQuestion.UseVisualStyleBackColor = False
        '
        'chkTax
        '
        Me.chkTax.AutoSize = True
        Me.chkTax.BackColor = System.Drawing.Color.Transparent
        Me.chkTax.Location = New System.Drawing.Point(118, 19)
        Me.chkTax.Name = "chkTax"
        Me.chkTax.Size = New System.Drawing.Size(75, 17)
        Me.chkTax.TabIndex = 1
        Me.chkTax.Text = "Tax Rates"
        Me.chkTax.UseVisualStyleBackColor = False
        '
        'chkSuppliers
        '
        Me.chkSuppliers.AutoSize = True
        Me.chkSuppliers.BackColor = System.Drawing.Color.Transparent
        Me.chkSuppliers.Location = New System.Drawing.Point(11, 56)
        Me.chkSuppliers.Name = "chkSuppliers"
        Me.chkSuppliers.Size = New System.Drawing.Size(69, 17)
        Me.chkSuppliers.TabIndex = 8
        Me.chkSuppliers.Text = "Suppliers"
        Me.chkSuppliers.UseVisualStyleBackColor = False
        '
        'chkDepartments
        '
        Me.chkDepartments.AutoSize = True
        Me.chkDepartments.BackColor = System.Drawing.Color.Transparent
        Me.chkDepartments.Location = New System.Drawing.Point(11, 37)
        Me.chkDepartments.Name = "chkDepartments"
        Me.chkDepartments.Size = New System.Drawing.Size(86, 17)
        Me.chkDepartments.TabIndex = 4
        Me.chkDepartments.Text = "Departments"
        Me.chkDepartments.UseVisualStyleBackColor = False
        '
        'chkGroups
        '
        Me.chkGroups.AutoSize = True
        Me.chkGroups.BackColor = System.Drawing.Color.Transparent
        Me.chkGroups.Location = New System.Drawing.Point(11, 19)
        Me.chkGroups.Name = "chkGroups"
        Me.chkGroups.Size = New System.Drawing.Size(60, 17)
        Me.chkGroups.TabIndex = 0
        Me.chkGroups.Text = "Groups"
        Me.chkGroups.UseVisualStyleBackColor = False
        '
        'editPath
        '
        Me.editPath.Location = New System.Drawing.Point(12, 235)
        Me.editPath.MaxLength = 500
        Me.editPath.Name = "editPath"
        Me.editPath.Size = New System.Drawing.Size(448, 20)
        Me.editPath.TabIndex = 2
        '
        'UiGroupBox2
        '
        Me.UiGroupBox2.Controls.Add(Me.comboDatabase)
        Me.UiGroupBox2.Controls.Add(Me.comboServers)
        Me.UiGroupBox2.Controls.Add(Me.butTest)
        Me.UiGroupBox2.Controls.Add(Me.Label2)
        Me.UiGroupBox2.Controls.Add(Me.chkTrusted)
        Me.UiGroupBox2.Controls.Add(Me.groupAuthentication)
        Me.UiGroupBox2.Controls.Add(Me.Label5)
        Me.UiGroupBox2.Location = New System.Drawing.Point(12, 11)
        Me.UiGroupBox2.Name = "UiGroupBox2"
        Me.UiGroupBox2.Size = New System.Drawing.Size(448, 195)
        Me.UiGroupBox2.TabIndex = 0
        Me.UiGroupBox2.TabStop = False
        Me.UiGroupBox2.Text = "SQL Connection"
        '
        'comboDatabase
        '
        Me.comboDatabase.FormattingEnabled = True
        Me.comboDatabase.Location = New System.Drawing.Point(9, 164)
        Me.comboDatabase.Name = "comboDatabase"
        Me.comboDatabase.Size = New System.Drawing.Size(319, 21)
        Me.comboDatabase.TabIndex = 14
        '
        'comboServers
        '
        Me.comboServers.FormattingEnabled = True
        Me.comboServers.Location = New System.Drawing.Point(9, 29)
        Me.comboServers.Name = "comboServers"
        Me.comboServers.Size = New System.Drawing.Size(319, 21)
        Me.comboServers.TabIndex = 10
        '
        'butTest
        '
        Me.butTest.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.butTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butTest.Location = New System.Drawing.Point(334, 30)
        Me.butTest.Name = "butTest"
        Me.butTest.Size = New System.Drawing.Size(106, 155)
        Me.butTest.TabIndex = 13
        Me.butTest.Text = "Test Connection"
        Me.butTest.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 150)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Database name"
        '
        'chkTrusted
        '
        Me.chkTrusted.AutoSize = True
        Me.chkTrusted.BackColor = System.Drawing.Color.Transparent
        Me.chkTrusted.Checked = True
        Me.chkTrusted.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTrusted.Location = New System.Drawing.Point(11, 56)
        Me.chkTrusted.Name = "chkTrusted"
        Me.chkTrusted.Size = New System.Drawing.Size(141, 17)
        Me.chkTrusted.TabIndex = 10
        Me.chkTrusted.Text = "Use Trusted Connection"
        Me.chkTrusted.UseVisualStyleBackColor = False
        '
        'groupAuthentication
        '
        Me.groupAuthentication.Controls.Add(Me.textPassword)
        Me.groupAuthentication.Controls.Add(Me.textUsername)
        Me.groupAuthentication.Controls.Add(Me.Label4)
        Me.groupAuthentication.Controls.Add(Me.Label3)
        Me.groupAuthentication.Location = New System.Drawing.Point(10, 69)
        Me.groupAuthentication.Name = "groupAuthentication"
        Me.groupAuthentication.Size = New System.Drawing.Size(318, 74)
        Me.groupAuthentication.TabIndex = 9
        Me.groupAuthentication.TabStop = False
        '
        'textPassword
        '
        Me.textPassword.Location = New System.Drawing.Point(77, 41)
        Me.textPassword.Name = "textPassword"
        Me.textPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.textPassword.Size = New System.Drawing.Size(219, 20)
        Me.textPassword.TabIndex = 4
        '
        'textUsername
        '
        Me.textUsername.Location = New System.Drawing.Point(77, 14)
        Me.textUsername.Name = "textUsername"
        Me.textUsername.Size = New System.Drawing.Size(219, 20)
        Me.textUsername.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(5, 41)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 17)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Password"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(5, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 17)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "User name"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(14, 14)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Server Name"
        '
        'butExit
        '
        Me.butExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.butExit.ImageIndex = 2
        Me.butExit.Location = New System.Drawing.Point(361, 501)
        Me.butExit.Name = "butExit"
        Me.butExit.Size = New System.Drawing.Size(99, 42)
        Me.butExit.TabIndex = 8
        Me.butExit.Text = "EXIT"
        Me.butExit.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(9, 219)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(196, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Source Folder (Usually C:\Touch\Data) "
        '
        'butNext
        '
        Me.butNext.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.butNext.ImageIndex = 1
        Me.butNext.Location = New System.Drawing.Point(12, 501)
        Me.butNext.Name = "butNext"
        Me.butNext.Size = New System.Drawing.Size(99, 42)
        Me.butNext.TabIndex = 7
        Me.butNext.Text = "IMPORT"
        Me.butNext.UseVisualStyleBackColor = False
        '
        'butBrowse
        '
        Me.butBrowse.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.butBrowse.Location = New System.Drawing.Point(396, 212)
        Me.butBrowse.Name = "butBrowse"
        Me.butBrowse.Size = New System.Drawing.Size(64, 23)
        Me.butBrowse.TabIndex = 3
        Me.butBrowse.Text = "Browse"
        Me.butBrowse.UseVisualStyleBackColor = False
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        Me.FolderBrowserDialog1.ShowNewFolderButton = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(472, 572)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.groupImportOptions)
        Me.Controls.Add(Me.UiGroupBox2)
        Me.Controls.Add(Me.editPath)
        Me.Controls.Add(Me.butBrowse)
        Me.Controls.Add(Me.butNext)
        Me.Controls.Add(Me.butExit)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Import From Beltarix Pos 3"
        Me.groupImportOptions.ResumeLayout(False)
        Me.groupImportOptions.PerformLayout()
        Me.UiGroupBox2.ResumeLayout(False)
        Me.UiGroupBox2.PerformLayout()
        Me.groupAuthentication.ResumeLayout(False)
        Me.groupAuthentication.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UiGroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents butTest As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkTrusted As System.Windows.Forms.CheckBox
    Friend WithEvents groupAuthentication As System.Windows.Forms.GroupBox
    Friend WithEvents textPassword As System.Windows.Forms.TextBox
    Friend WithEvents textUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents butExit As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents butNext As System.Windows.Forms.Button
    Friend WithEvents butBrowse As System.Windows.Forms.Button
    Friend WithEvents groupImportOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkGroups As System.Windows.Forms.CheckBox
    Friend WithEvents editPath As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents chkSuppliers As System.Windows.Forms.CheckBox
    Friend WithEvents chkDepartments As System.Windows.Forms.CheckBox
    Friend WithEvents chkStock As System.Windows.Forms.CheckBox
    Friend WithEvents chkScreen As System.Windows.Forms.CheckBox
    Friend WithEvents chkCondiment As System.Windows.Forms.CheckBox
    Friend WithEvents chkShifts As System.Windows.Forms.CheckBox
    Friend WithEvents chkUnits As System.Windows.Forms.CheckBox
    Friend WithEvents chkQuestion As System.Windows.Forms.CheckBox
    Friend WithEvents chkTax As System.Windows.Forms.CheckBox
    Friend WithEvents chkOpen As System.Windows.Forms.CheckBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents chkOperator As System.Windows.Forms.CheckBox
    Friend WithEvents chkMixMatch As System.Windows.Forms.CheckBox
    Friend WithEvents butNone As System.Windows.Forms.Button
    Friend WithEvents butAll As System.Windows.Forms.Button
    Friend WithEvents chkCustomer As System.Windows.Forms.CheckBox
    Friend WithEvents chkCustDisp As System.Windows.Forms.CheckBox
    Friend WithEvents chkReceipt As System.Windows.Forms.CheckBox
    Friend WithEvents chkTender As System.Windows.Forms.CheckBox
    Friend WithEvents chkLoyalty As System.Windows.Forms.CheckBox
    Friend WithEvents chkCommission As System.Windows.Forms.CheckBox
    Friend WithEvents chkExchange As System.Windows.Forms.CheckBox
    Friend WithEvents chkReason As System.Windows.Forms.CheckBox
    Friend WithEvents chkHotcode As System.Windows.Forms.CheckBox
    Friend WithEvents chkLocation As System.Windows.Forms.CheckBox
    Friend WithEvents chkCustomerGroup As System.Windows.Forms.CheckBox
    Friend WithEvents chkChalkboard As System.Windows.Forms.CheckBox
    Friend WithEvents chkChargeSheets As System.Windows.Forms.CheckBox
    Friend WithEvents chkPostsale As System.Windows.Forms.CheckBox
    Friend WithEvents chkEnquiry As System.Windows.Forms.CheckBox
    Friend WithEvents chkStocks As System.Windows.Forms.CheckBox
    Friend WithEvents comboTill As System.Windows.Forms.ComboBox
    Friend WithEvents comboDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents comboServers As System.Windows.Forms.ComboBox
    Friend WithEvents chkMenus As System.Windows.Forms.CheckBox

End Class
