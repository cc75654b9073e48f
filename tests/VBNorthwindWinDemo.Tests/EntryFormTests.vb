''' <summary>
''' The data-entry screens on a new record. Opening a stored record (GetRecord), navigating to one,
''' saving a valid record and deleting run their OleDb commands (DLCustomers, DLOrders, DLProducts)
''' against Jet, which Mono lacks; the lookup lists are filled by the test.
''' </summary>
Public Class EntryFormTests

    <Fact>
    Public Sub NewCustomerIsCheckedUndoneAndPromptedOnClose()
        ' Screen logs in a user with the role DATENT, starts a timer that answers modal dialogs,
        ' and disposes every open form on Dispose.
        Using screen As New Screen("DATENT")
            ' Fills the static cache of EmployeesList with keys 1 and 2, so the screen reads no
            ' database for its employees.
            Screen.Lookup(Of EmployeesList)(1, "Davolio", 2, "Fuller")
            ' Runs the private click handler with a null sender and empty EventArgs; the entry
            ' screen it opens is then found by name among the open forms.
            Screen.Run(New CustomersSearchForm, "btnNew_Click")
            Dim entry As Form = Screen.Opened("CustomersDataEntryForm")
            Screen.Type(entry, "CustomerIDTextBox", "NEWCO")
            ' 47 characters breaks the CompanyName length rule of 40.
            Screen.Type(entry, "CompanyNameTextBox", New String("x"c, 47))
            ' What the ErrorProvider shows beside the field (Mono's ErrorProvider does not read it).
            Dim customer As ComponentModel.IDataErrorInfo = CType(CType(Screen.Find(entry, "BLCustomersBindingSource"), BindingSource).Current, ComponentModel.IDataErrorInfo)
            Assert.Equal("CompanyName column length must be less  40", customer("CompanyName"))
            ' An optional field left empty breaks no rule.
            Assert.Equal("", customer("Region"))

            CType(Screen.Find(entry, "btnSave"), Button).PerformClick()
            ' The failed save shows an ExceptionMessageBox; the timer closes it and stores its
            ' details text in Errors, and Single requires exactly one.
            Assert.Contains("CompanyName column length must be less  40", screen.Errors.Single())
            ' Saving on close fails on the same rule: the screen stays open with the edits.
            screen.Answer = DialogResult.Yes
            entry.Close()
            ' Still open, because answering Yes tried the save again and it failed, adding the
            ' second error.
            Assert.False(entry.IsDisposed)
            Assert.Equal(2, screen.Errors.Count)
            ' No from now on discards changes on close, and clearing Seen leaves only the prompt
            ' of the final close to check.
            screen.Answer = DialogResult.No
            screen.Seen.Clear()

            ' The orders grid offers the employees by name.
            Assert.Equal({"Davolio", "Fuller"}, CType(Screen.Find(entry, "OrdersEmployeeIDBindingSource"), BindingSource).Cast(Of Object).Select(Function(pair) pair.ToString()))

            ' Cancel undoes the edit both in the text box and in the bound customer object.
            CType(Screen.Find(entry, "btnCancel"), Button).PerformClick()
            Assert.Equal("", CType(Screen.Find(entry, "CompanyNameTextBox"), Control).Text)
            Assert.Equal("", CType(CType(Screen.Find(entry, "BLCustomersBindingSource"), BindingSource).Current, BLCustomers).CompanyName)

            entry.Close()
            Assert.Equal({"The record has been modified. Do you want the save the changes?"}, screen.Seen)
            ' With Answer set to No, the close goes through and the form is disposed.
            Assert.True(entry.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub NewProductTakesSupplierAndCategoryFromTheirLists()
        Using screen As New Screen("DATENT")
            Screen.Lookup(Of SuppliersList)(1, "Exotic Liquids", 2, "Tokyo Traders")
            Screen.Lookup(Of CategoriesList)(1, "Beverages", 2, "Condiments")
            Screen.Run(New Global.ProductsSearchForm, "btnNew_Click")
            Dim entry As Form = Screen.Opened("ProductsDataEntryForm")
            ' Index 1 is the second pair, key 2, so both ID text boxes show 2.
            CType(Screen.Find(entry, "SupplierIDComboBox"), ComboBox).SelectedIndex = 1
            CType(Screen.Find(entry, "CategoryIDComboBox"), ComboBox).SelectedIndex = 1
            Assert.Equal("2", CType(Screen.Find(entry, "SupplierIDTextBox"), Control).Text)
            Assert.Equal("2", CType(Screen.Find(entry, "CategoryIDTextBox"), Control).Text)

            ' 41 characters, one past 40, breaks the ProductName length rule.
            Screen.Type(entry, "ProductNameTextBox", New String("x"c, 41))
            CType(Screen.Find(entry, "btnSave"), Button).PerformClick()
            Assert.Contains("ProductName column length must be less  40", screen.Errors.Single())
        End Using
    End Sub

    <Fact>
    Public Sub NewOrderOffersTheEmployeesAndChecksItsFields()
        Using screen As New Screen("DATENT")
            Screen.Lookup(Of EmployeesList)(1, "Davolio", 2, "Fuller")
            Screen.Run(New OrdersSearchForm, "btnNew_Click")
            Dim entry As Form = Screen.Opened("OrdersDataEntryForm")
            Dim employees As ComboBox = CType(Screen.Find(entry, "EmployeeIDComboBox"), ComboBox)
            Dim order As BLOrders = CType(CType(Screen.Find(entry, "BLOrdersBindingSource"), BindingSource).Current, BLOrders)
            Assert.Equal({"Davolio", "Fuller"}, employees.Items.Cast(Of Object).Select(Function(pair) pair.ToString()))
            employees.SelectedIndex = 1
            ' WriteValue pushes the combo's SelectedValue into the bound order at once, so the
            ' order holds key 2 for the second name.
            employees.DataBindings("SelectedValue").WriteValue()
            Assert.Equal(2, order.EmployeeID)

            Screen.Type(entry, "ShipNameTextBox", New String("x"c, 41))
            CType(Screen.Find(entry, "btnSave"), Button).PerformClick()
            Assert.Contains("ShipName column length must be less  40", screen.Errors.Single())

            CType(Screen.Find(entry, "btnCancel"), Button).PerformClick()
            Assert.Equal("", CType(Screen.Find(entry, "ShipNameTextBox"), Control).Text)
            ' Cancel resets EmployeeID to 0 along with the ship name.
            Assert.Equal(0, order.EmployeeID)
        End Using
    End Sub

End Class
