Imports System.Data.Odbc
Imports FormPrinter.App.Common.License
Imports FormPrinter.App.Core.Database
Imports FormPrinter.App.Core.DataModel
Imports FormPrinter.App.Core.License
Imports FormPrinter.Gui_FP.Gui.FPWindows
Imports FormPrinter.Gui_FP.Gui.SelControls
Imports FormPrinter.Gui_FP.Gui.SelControls.Controls

''' <summary>
''' Database link against the MariaDB that .ci/run starts on 127.0.0.1 (ODBC driver "MariaDB
''' Unicode", database formprinter_test, user fptest); FP_TEST_ODBC overrides the connection string.
''' The tests make their own table fp_test_kunden (ID column, Name, Ort).
''' </summary>
Public Class DatabaseTests
   Implements IClassFixture(Of MainWindowFixture), IDisposable

   Private Const Table As String = "fp_test_kunden"
   Private Const ConnectionName As String = "Testdatenbank"
   Private ReadOnly fx As MainWindowFixture
   Private ReadOnly connectionString As String =
      If(Environment.GetEnvironmentVariable("FP_TEST_ODBC"),
         "Driver={MariaDB Unicode};Server=127.0.0.1;Port=3306;Database=formprinter_test;Uid=fptest;Pwd=fptest;")

   Public Sub New(fixture As MainWindowFixture)
      fx = fixture
      Using connection As New OdbcConnection(connectionString)
         connection.Open()
         For Each statement As String In {$"DROP TABLE IF EXISTS {Table}",
                          $"CREATE TABLE {Table} (ID INT AUTO_INCREMENT PRIMARY KEY, Name VARCHAR(100), Ort VARCHAR(100))",
                          $"INSERT INTO {Table} (Name, Ort) VALUES ('Anna Albers', 'Bonn'), ('Bert Brandt', 'Köln')"}
            Using command As New OdbcCommand(statement, connection)
               command.ExecuteNonQuery()
            End Using
         Next
      End Using
      ' The database link is a company feature on top of DataConnect (Business edition): tried here
      ' as the Business demo with the company key set, as such a customer runs the program.
      fx.Ui(Sub()
               Context.Config.EnableFeaturesForCompanyKey = "pelrebex"
               Context.LicenseManager.SetLicense(DemoLicense.CreateForEdition(Editions.BusinessEdition))
               Assert.True(Context.LicenseManager.HasPermission(Features.DatabaseConnection))
            End Sub)
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      fx.Ui(Sub()
               Context.Formular = Nothing
               Context.Config.DbConnectionStrings.Remove(ConnectionName)
               Context.Config.EnableFeaturesForCompanyKey = ""
               Context.LicenseManager.SetLicense(DemoLicense.CreateForEdition(Editions.ProfessionalEdition))
            End Sub)
   End Sub

   <Fact>
   Public Sub Wizard_LinksTheFormToATableOfTheNamedConnection()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               Dim tbName = fx.DropNewElement(Of SelTextBox)()
               Dim setup As New SetupWindowFile_Database(fx.Form)
               Assert.Null(setup.TestConnection(connectionString))
               Assert.NotNull(setup.TestConnection("Driver={MariaDB Unicode};Server=127.0.0.1;Port=3306;Database=gibtsnicht;Uid=fptest;Pwd=falsch;"))

               Using window As New SetupWindowDatabase(setup)
                  window.Show()
                  ' page "Datenquelle": a named connection string is added and chosen
                  window.TB_Name.Text = ConnectionName
                  window.TB_ConnectionString.Text = connectionString
                  window.BT_AddOrUpdate.PerformClick()
                  Assert.Equal(connectionString, Context.Config.DbConnectionStrings(ConnectionName))
                  Assert.Equal(ConnectionName, window.LB_Connections.SelectedItem)
                  window.BT_Weiter.PerformClick()
                  ' page "Tabelle": the tables of the database and the columns of the chosen one
                  Assert.Contains(Table, window.CB_Table.Items.Cast(Of String)())
                  window.CB_Table.SelectedItem = Table
                  Assert.Equal({"ID", "Name", "Ort"}, window.CB_TitleColumn.Items.Cast(Of String)())
                  window.CB_TitleColumn.SelectedItem = "Name"
                  ' the "Weiter" button ignores a second click within its debounce time
                  Threading.Thread.Sleep(1100)
                  window.BT_Weiter.PerformClick()
               End Using
               ' the mapping tab of the main window: the field gets its column, "Weiter" ends the setup
               tbName.DataConnectColumnIndex = 1
               setup.CompleteSetup()

               Assert.Equal(Table, Context.Formular.DatabaseProperties.TableName)
               Assert.Equal("Name", Context.Formular.DatabaseProperties.TitleColumnName)
               Assert.Equal("Name", tbName.DataColumnName)
            End Sub)
   End Sub

   <Fact>
   Public Sub RecordSavedFromFields_IsFound_Updated_AndDeleted()
      Dim provider As New MySqlDatabaseProvider(connectionString)
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               Dim tbName = fx.DropNewElement(Of SelTextBox)()
               Dim tbOrt = fx.DropNewElement(Of SelTextBox)()
               tbName.DataColumnName = "Name"
               tbOrt.DataColumnName = "Ort"
               Context.Config.DbConnectionStrings(ConnectionName) = connectionString
               Context.Formular.DatabaseProperties = New DatabaseProperties(ConnectionName, Table, MySqlDatabaseProvider.ProviderId, "Name")
               Context.Modus(SelectableControlBase.Modie.Edit) = False

               fx.Form.B_DatabaseNewRecord.PerformClick()
               tbName.Text = "Erika Mustermann"
               tbOrt.Text = "Ulm"
               fx.Form.B_DatabaseSave.PerformClick()
            End Sub)

      ' The search dialog's query: the typed words are searched in all text columns.
      Dim found = provider.FindRows(Table, {"muster"}, 50)
      Assert.Equal(1, found.Rows.Count)
      Assert.Equal("Ulm", found.Rows(0)("Ort"))
      Dim id = found.Rows(0)("ID")

      fx.Ui(Sub()
               Context.Formular.SelControls.OfType(Of SelTextBox)().Single(Function(x) x.DataColumnName = "Ort").Text = "Augsburg"
               fx.Form.B_DatabaseSave.PerformClick()
            End Sub)
      Assert.Equal("Augsburg", provider.GetById(Table, id)("Ort"))
      Assert.Equal(3, provider.FindRows(Table, {}, 50).Rows.Count)

      provider.Delete(Table, provider.GetById(Table, id))
      Assert.Null(provider.GetById(Table, id))
   End Sub
End Class
