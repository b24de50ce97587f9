' Tests linking a form to a database table over ODBC against a live database. Covered are the
' connection wizard started from the menu, saving, searching, undoing, redoing and deleting
' records through the main window's buttons, and the licence check for the feature. The
' constructor rebuilds and fills the test table and turns the feature on with the company key and
' a Business demo licence. Dispose clears the form and the named connection, empties the key and
' sets a Professional demo licence. Modal opens a modal window without blocking, runs the test's
' actions on it and closes it, while QueryOrt reads the database directly to check what the
' program wrote.
Imports System.Data.Odbc
Imports FormPrinter.App.Common.Interactions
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
   ''' <summary>
   ''' The environment variable wins when it is set; otherwise the local default is used.
   ''' </summary>
   Private ReadOnly connectionString As String =
      If(Environment.GetEnvironmentVariable("FP_TEST_ODBC"),
         "Driver={MariaDB Unicode};Server=127.0.0.1;Port=3306;Database=formprinter_test;Uid=fptest;Pwd=fptest;")

   Public Sub New(fixture As MainWindowFixture)
      fx = fixture
      Using connection As New OdbcConnection(connectionString)
         connection.Open()
         ' The table is dropped and created again for every test instance, so each test starts
         ' with exactly the two seed rows.
         For Each statement As String In {$"DROP TABLE IF EXISTS {Table}",
                          $"CREATE TABLE {Table} (ID INT AUTO_INCREMENT PRIMARY KEY, Name VARCHAR(100), Ort VARCHAR(100))",
                          $"INSERT INTO {Table} (Name, Ort) VALUES ('Anna Albers', 'Bonn'), ('Bert Brandt', 'Köln')"}
            Using command As New OdbcCommand(statement, connection)
               command.ExecuteNonQuery()
            End Using
         Next
      End Using
      ' The database link is a company feature (the company key of the program's settings) on top
      ' of DataConnect, which the program offers to try as the Business demo.
      fx.Ui(Sub()
               Context.Config.EnableFeaturesForCompanyKey = "pelrebex"
               Context.LicenseManager.SetLicense(DemoLicense.CreateForEdition(Editions.BusinessEdition))
            End Sub)
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      fx.Ui(Sub()
               Context.Formular = Nothing
               ' Removing the named connection keeps it out of the shared settings for later test
               ' classes.
               Context.Config.DbConnectionStrings.Remove(ConnectionName)
               Context.Config.EnableFeaturesForCompanyKey = ""
               ' A Professional demo licence has no DataConnect, so the database feature is off
               ' again after this class.
               Context.LicenseManager.SetLicense(DemoLicense.CreateForEdition(Editions.ProfessionalEdition))
            End Sub)
   End Sub

   <Fact>
   Public Sub Wizard_FromTheMenu_LinksTheFormToATableOfTheNamedConnection()
      Dim tbName As SelTextBox = Nothing
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               tbName = fx.DropNewElement(Of SelTextBox)()
               Dim setup As New SetupWindowFile_Database(fx.Form)
               ' TestConnection gives Nothing on success and something non-null on failure. The
               ' second string names a database that does not exist and uses a wrong password.
               Assert.Null(setup.TestConnection(connectionString))
               Assert.NotNull(setup.TestConnection("Driver={MariaDB Unicode};Server=127.0.0.1;Port=3306;Database=gibtsnicht;Uid=fptest;Pwd=falsch;"))
               setup.AbortSetup()
            End Sub)

      ' The menu click opens the wizard modally, which is why it goes through Modal; the page
      ' actions in the second lambda run while the wizard is open.
      Modal(Of SetupWindowDatabase)(
         Sub() fx.Form.TSM_Datenbankanbindung.PerformClick(),
         Sub(window)
            ' page "Datenquelle": a named connection string is added and chosen
            window.TB_Name.Text = ConnectionName
            window.TB_ConnectionString.Text = connectionString
            ' AddOrUpdate stores the connection string in Context.Config under the name and
            ' selects that name in the list.
            window.BT_AddOrUpdate.PerformClick()
            Assert.Equal(connectionString, Context.Config.DbConnectionStrings(ConnectionName))
            Assert.Equal(ConnectionName, window.LB_Connections.SelectedItem)
            window.BT_Weiter.PerformClick()
            ' page "Tabelle": the tables of the database and the columns of the chosen one
            Assert.Contains(Table, window.CB_Table.Items.Cast(Of String)())
            window.CB_Table.SelectedItem = Table
            ' The title-column list shows the table's columns in the order they were created.
            Assert.Equal({"ID", "Name", "Ort"}, window.CB_TitleColumn.Items.Cast(Of String)())
            window.CB_TitleColumn.SelectedItem = "Name"
            ' the "Weiter" button ignores a second click within its debounce time
            Threading.Thread.Sleep(1100)
            ' This second Weiter finishes the wizard, and the next block checks the mapping tab it
            ' leads to.
            window.BT_Weiter.PerformClick()
         End Sub)

      fx.Ui(Sub()
               ' the mapping tab of the main window: each field's list holds the table's columns
               Assert.Equal({"(keine Spalte)", "ID", "Name", "Ort"}, [Global].ControlDataConnectComboBox.Items.Cast(Of String)())
               Assert.Equal("Name", fx.Form.CB_DC_TitelColumn.SelectedItem)
               ' Index 1 selects Name because it counts the table columns (ID=0, Name=1, Ort=2),
               ' not the combo entries, where the leading no-column item pushes Name to position
               ' 2.
               tbName.DataConnectColumnIndex = 1
               ' Finishing writes the table, the title column and each field's column name into
               ' the form, and shows the database panel.
               fx.Form.B_DC_FertigStellen.PerformClick()

               Assert.Equal(Table, Context.Formular.DatabaseProperties.TableName)
               Assert.Equal("Name", Context.Formular.DatabaseProperties.TitleColumnName)
               Assert.Equal("Name", tbName.DataColumnName)
               Assert.True(fx.Form.SP_Database.Visible)
            End Sub)
   End Sub

   <Fact>
   Public Sub RecordSavedFromFields_IsFoundBySearch_Updated_AndDeleted()
      ' Answers the program's questions in place of dialogs. Its InformUser throws, so any
      ' unexpected message fails the test.
      Dim interactions As New AnsweringInteractions()
      Dim before As IUserInteractions = Nothing
      Dim tbName As SelTextBox = Nothing, tbOrt As SelTextBox = Nothing
      fx.Ui(Sub()
               ' The previous interactions are kept and put back in Finally, because Context is
               ' shared with every other test.
               before = Context.Interactions
               Context.Interactions = interactions
               fx.NewFormularWithPage()
               tbName = fx.DropNewElement(Of SelTextBox)()
               tbOrt = fx.DropNewElement(Of SelTextBox)()
               tbName.DataColumnName = "Name"
               tbOrt.DataColumnName = "Ort"
               Context.Config.DbConnectionStrings(ConnectionName) = connectionString
               ' The form is bound directly, without the wizard, by connection name, table,
               ' provider and title column.
               Context.Formular.DatabaseProperties = New DatabaseProperties(ConnectionName, Table, MySqlDatabaseProvider.ProviderId, "Name")
               Context.Modus(SelectableControlBase.Modie.Edit) = False

               fx.Form.B_DatabaseNewRecord.PerformClick()
               tbName.Text = "Erika Mustermann"
               tbOrt.Text = "Ulm"
               ' Saving a new record inserts it as a row; QueryOrt below confirms it.
               fx.Form.B_DatabaseSave.PerformClick()
               ' a new empty record clears the fields
               fx.Form.B_DatabaseNewRecord.PerformClick()
               Assert.Equal("", tbOrt.Text)
            End Sub)
      ' From here on, database checks run off the UI thread, straight through ODBC.
      Try
         Assert.Equal("Ulm", QueryOrt("Erika Mustermann"))

         ' The search dialog: part of the name is searched in all text columns.
         Modal(Of DatabaseSearchDialog)(
            Sub() fx.Form.B_DatabaseSearch.PerformClick(),
            Sub(dialog)
               ' A lower-case part of the name finds exactly one row out of three: the two seed
               ' rows and the one just saved.
               dialog.TB_Search.Text = "muster"
               dialog.B_Search.PerformClick()
               Assert.Equal(1, dialog.DGV_SearchResult.Rows.Count)
               ' Open loads the chosen record. Modal waits for the open call to finish, so the
               ' next block sees the loaded fields.
               dialog.B_Open.PerformClick()
            End Sub)

         fx.Ui(Sub()
                  Assert.Equal("Erika Mustermann", tbName.Text)
                  Assert.Equal("Ulm", tbOrt.Text)
                  ' The window title ends with the title-column value of the loaded record.
                  Assert.EndsWith("Erika Mustermann", fx.Form.Text)
                  ' undo holds the record: back to the new empty one and forward again
                  fx.Form.TSM_Undo.PerformClick()
                  Assert.Equal("", tbOrt.Text)
                  Assert.EndsWith("<Neuer Datensatz>", fx.Form.Text)
                  fx.Form.TSM_Redo.PerformClick()
                  Assert.Equal("Ulm", tbOrt.Text)
                  Assert.EndsWith("Erika Mustermann", fx.Form.Text)
                  tbOrt.Text = "Augsburg"
                  ' Saving a record that was opened updates its existing row; the query below
                  ' reads the new value.
                  fx.Form.B_DatabaseSave.PerformClick()
               End Sub)
         Assert.Equal("Augsburg", QueryOrt("Erika Mustermann"))

         ' The deletion question is answered yes by AnsweringInteractions, so the row goes away
         ' without a dialog.
         fx.Ui(Sub() fx.Form.TSM_DB_DeleteRecord.PerformClick())
         Assert.Null(QueryOrt("Erika Mustermann"))
         ' The seed row is untouched, which shows that only the one record was deleted.
         Assert.Equal("Bonn", QueryOrt("Anna Albers"))
      Finally
         fx.Ui(Sub() Context.Interactions = before)
      End Try
   End Sub

   <Fact>
   Public Sub DatabaseLink_IsOnlyOfferedWithTheCompanyKeyAndDataConnect()
      fx.Ui(Sub()
               fx.NewFormularWithPage()
               ' With the constructor's key and Business demo licence, the feature is granted and
               ' the menu item is shown.
               Assert.True(Context.LicenseManager.HasPermission(Features.DatabaseConnection))
               Assert.True(fx.Form.TSM_Datenbankanbindung.Available)

               ' the company key alone does not grant it: Professional has no DataConnect
               Context.LicenseManager.SetLicense(DemoLicense.CreateForEdition(Editions.ProfessionalEdition))
               Assert.False(Context.LicenseManager.HasPermission(Features.DatabaseConnection))
               Assert.False(fx.Form.TSM_Datenbankanbindung.Available)

               ' nor does Business without the company key
               Context.LicenseManager.SetLicense(DemoLicense.CreateForEdition(Editions.BusinessEdition))
               Context.Config.EnableFeaturesForCompanyKey = ""
               Assert.False(Context.LicenseManager.HasPermission(Features.DatabaseConnection))
               ' The licence is set again after the key is cleared, so Available is checked after
               ' a licence change made with the key already empty.
               Context.LicenseManager.SetLicense(DemoLicense.CreateForEdition(Editions.BusinessEdition))
               Assert.False(fx.Form.TSM_Datenbankanbindung.Available)
            End Sub)
   End Sub

   ''' <summary>
   ''' Opens a modal window of the main window (open runs on its thread without waiting), lets
   ''' drive act on it as the user does, and waits until it is closed.
   ''' </summary>
   Private Sub Modal(Of T As Form)(open As Action, drive As Action(Of T))
      ' Errors thrown inside open are caught on the UI thread and handed to the test thread.
      ' Otherwise they would never reach the test.
      Dim openError As Exception = Nothing
      Dim opened As New Threading.ManualResetEventSlim(False)
      ' BeginInvoke returns at once, because open does not return until the modal window closes;
      ' opened is set only after open has returned.
      fx.Form.BeginInvoke(New MethodInvoker(Sub()
                                               Try
                                                  open()
                                               Catch ex As Exception
                                                  openError = ex
                                               Finally
                                                  opened.Set()
                                               End Try
                                            End Sub))
      Dim window As T = Nothing
      Dim waited = Stopwatch.StartNew()
      Try
         ' Polls every 50 ms for up to 20 seconds and stops early if open failed.
         While window Is Nothing AndAlso openError Is Nothing AndAlso waited.Elapsed.TotalSeconds < 20
            Threading.Thread.Sleep(50)
            ' The lookup in Application.OpenForms runs through Invoke, so it happens on the UI
            ' thread.
            window = DirectCast(fx.Form.Invoke(New Func(Of T)(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault())), T)
         End While
         ' Rethrowing with the original as the inner exception makes the failure appear on the
         ' test thread with its cause.
         If openError IsNot Nothing Then Throw New Exception(openError.Message, openError)
         Assert.NotNull(window)
         Dim driveError As Exception = Nothing
         ' Invoke runs drive on the UI thread while the modal window is open, so its clicks reach
         ' the window as a user's would.
         fx.Form.Invoke(New MethodInvoker(Sub()
                                             Try
                                                drive(window)
                                             Catch ex As Exception
                                                driveError = ex
                                             End Try
                                          End Sub))
         If driveError IsNot Nothing Then Throw New Exception(driveError.Message, driveError)
      Finally
         ' Closes the window if drive did not, so that open can return and set opened.
         If window IsNot Nothing Then fx.Form.Invoke(New MethodInvoker(Sub() If Not window.IsDisposed Then window.Close()))
         ' What open does after the window closes (e.g. loading the chosen record) is done before the test goes on.
         opened.Wait(TimeSpan.FromSeconds(20))
      End Try
   End Sub

   Private Function QueryOrt(name As String) As Object
      Using connection As New OdbcConnection(connectionString)
         connection.Open()
         ' The name goes in as a positional ODBC parameter (?), while the table name is a
         ' constant.
         Using command As New OdbcCommand($"SELECT Ort FROM {Table} WHERE Name = ?", connection)
            command.Parameters.AddWithValue("Name", name)
            ' ExecuteScalar returns the first column of the first row, or Nothing when no row
            ' matches; the delete check relies on the Nothing.
            Return command.ExecuteScalar()
         End Using
      End Using
   End Function

   ''' <summary>Answers the program's questions: yes to deleting, no to saving the record left open.</summary>
   Private Class AnsweringInteractions
      Implements IUserInteractions

      Public Sub InformUser(msg As String, level As NotificationLevel) Implements IUserInteractions.InformUser
         ' No plain message is expected in these tests, so any message fails the test.
         Throw New InvalidOperationException(msg)
      End Sub

      Public Function InformUserWithAbort(msg As String, level As NotificationLevel) As Boolean Implements IUserInteractions.InformUserWithAbort
         Return True
      End Function

      Public Function AskUser(question As String, Optional level As NotificationLevel = NotificationLevel.Normal) As Boolean Implements IUserInteractions.AskUser
         ' Says no to every yes/no question, such as whether to save the record left open.
         Return False
      End Function

      Public Function AskUserWithAbort(question As String, level As NotificationLevel) As Object Implements IUserInteractions.AskUserWithAbort
         Return False
      End Function

      Public Sub RequestUserToRetry(msg As String, level As NotificationLevel) Implements IUserInteractions.RequestUserToRetry
      End Sub
   End Class
End Class
