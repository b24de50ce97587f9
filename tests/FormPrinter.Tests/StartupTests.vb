' Exercises program startup, the dependency task runner it builds on, and the crash handler's
' treatment of a corrupt font. The startup fact runs StartupTasks on its own STA thread, stores
' the thread ids and any exception in locals, and asserts on the shared static Context only after
' Join. The runner facts build small DependencyTaskBuilder graphs and record which tasks ran, in
' what order and on which thread. The crash fact swaps Context.Interactions for a recording stub,
' calls the private Shared HandleKnownCrashIssues through reflection, and restores the previous
' interactions in Finally.
Imports System.Reflection
Imports System.Threading
Imports FormPrinter.App.Common.DependencyTasks
Imports FormPrinter.App.Common.Interactions
Imports FormPrinter.Gui_FP.Bootstrap

''' <summary>
''' The start of the program as Main runs it (StartupTasks with the real CompositionRoot), the
''' rules of the task runner it rests on, and the crash path's handling of a corrupt font.
''' </summary>
Public Class StartupTests

   <Fact>
   Public Sub StartupTasksBeforeGui_BuildContainerLicenceAndMainForm()
      ' These locals are written on the started thread and read here only after Join returns.
      Dim tasks As StartupTasks = Nothing
      Dim mainThreadId As Integer
      ' Stays -1 if InvokeRequired is true, so the later Equal against mainThreadId then fails.
      Dim formThreadId As Integer = -1
      Dim failure As Exception = Nothing
      ' A dedicated thread is used because its apartment can be set to STA before Start, which
      ' Windows Forms needs.
      Dim main As New Thread(
         Sub()
            Try
               mainThreadId = Thread.CurrentThread.ManagedThreadId
               tasks = New StartupTasks()
               tasks.StartupTasksBeforeGuiVisible.Run()
               ' The form was made on this thread: its handle belongs to it.
               Dim unused = tasks.MainForm.Handle
               ' Reading Handle above forces the window handle to exist, so InvokeRequired
               ' compares this thread with the thread that owns the handle.
               formThreadId = If(tasks.MainForm.InvokeRequired, -1, Thread.CurrentThread.ManagedThreadId)
               ' The form is disposed on the thread that created it; the asserts after Join
               ' compare only references.
               tasks.MainForm.Dispose()
            Catch ex As Exception
               ' An exception on this thread would not reach xUnit, so it is kept and rethrown
               ' wrapped after Join.
               failure = ex
            End Try
         End Sub)
      main.SetApartmentState(ApartmentState.STA)
      main.Start()
      ' A start that hangs fails after 120 seconds instead of blocking the test run.
      Assert.True(main.Join(TimeSpan.FromSeconds(120)), "Start hängt")
      If failure IsNot Nothing Then Throw New Exception("Start fehlgeschlagen", failure)

      Assert.NotNull(tasks.MainForm)
      ' Context.MainForm is static state that the startup tasks set to the same instance.
      Assert.Same(tasks.MainForm, Context.MainForm)
      Assert.Equal(mainThreadId, formThreadId)
      ' Resolved from the container after it was built
      Assert.NotNull(Context.HttpClientFactory)
      Assert.NotNull(Context.LicenseManager)
      Assert.NotNull(Context.SelControlTypeMapping)
      ' No licence file: the free edition
      Assert.Equal("Free", Context.LicenseManager.EditionName)
      Assert.False(Context.LicenseManager.License.IsDemo)
   End Sub

   <Fact>
   Public Sub TaskRunner_RunsInDependencyOrder_StaTasksOnCallingThread()
      ' A concurrent queue is used because tasks may enqueue from worker threads, and its order is
      ' the completion order.
      Dim order As New Concurrent.ConcurrentQueue(Of String)
      Dim staThread As Integer = -1
      Dim workerThread As Integer = -1
      Dim builder As New DependencyTaskBuilder()
      ' c is declared first but needs a and b, so declaration order does not decide run order.
      builder.Perform("c", Sub()
                              staThread = Thread.CurrentThread.ManagedThreadId
                              order.Enqueue("c")
                           End Sub).StaThreadOnly().After("a", "b")
      builder.Perform("a", Sub()
                              ' a is slow on purpose, yet b and c still wait for it.
                              Thread.Sleep(50)
                              workerThread = Thread.CurrentThread.ManagedThreadId
                              order.Enqueue("a")
                           End Sub)
      builder.Perform("b", Sub() order.Enqueue("b")).After("a")

      ' Up to three threads run the tasks; c, being StaThreadOnly, must run on this calling
      ' thread, and Run returns only after all of them finish.
      builder.GetRunnerWithMaxThreadCount(3).Run()

      Assert.Equal({"a", "b", "c"}, order.ToArray())
      Assert.Equal(Thread.CurrentThread.ManagedThreadId, staThread)
      Assert.NotEqual(Thread.CurrentThread.ManagedThreadId, workerThread)
   End Sub

   <Fact>
   Public Sub TaskRunner_FailureStopsDependents_SkipOnFailureDoesNot()
      Dim ran As New Concurrent.ConcurrentBag(Of String)
      Dim builder As New DependencyTaskBuilder()
      ' Chain: skipped, afterSkipped, failing, afterFailing. SkipOnFailure lets afterSkipped run
      ' despite the IOException, while the failure of "failing" blocks afterFailing.
      builder.Perform("skipped", Sub() Throw New IOException("egal")).SkipOnFailure()
      builder.Perform("afterSkipped", Sub() ran.Add("afterSkipped")).After("skipped")
      builder.Perform("failing", Sub() Throw New ArgumentException("kaputt")).After("afterSkipped")
      builder.Perform("afterFailing", Sub() ran.Add("afterFailing")).After("failing")

      ' Assert.Throws needs the exact type, so Run must rethrow the task's ArgumentException
      ' itself rather than a wrapper.
      Dim ex = Assert.Throws(Of ArgumentException)(Sub() builder.GetRunnerWithMaxThreadCount(2).Run())
      Assert.Equal("kaputt", ex.Message)
      Assert.Contains("afterSkipped", ran)
      Assert.DoesNotContain("afterFailing", ran)
   End Sub

   <Fact>
   Public Sub TaskBuilder_RejectsUnknownDependency()
      Dim builder As New DependencyTaskBuilder()
      builder.Perform("a", Sub() Return).After("gibtsnicht")
      ' The unknown name is rejected when the runner is built, not when After is called.
      Assert.Throws(Of InvalidOperationException)(Sub() builder.GetRunnerWithMaxThreadCount(1))
   End Sub

   <Fact>
   Public Sub CrashPath_CorruptFont_IsExplainedInsteadOfCrashDialog()
      Dim interactions As New AskingInteractions()
      Dim before = Context.Interactions
      Context.Interactions = interactions
      Try
         Dim fontMessage = "Die Schriftart Arial unterstützt den Schnitt Regular nicht."
         ' The font message is recognised both at the top level and as InnerException, and each
         ' case asks the user one question.
         Assert.True(HandleKnownCrashIssues(New ArgumentException(fontMessage)))
         Assert.True(HandleKnownCrashIssues(New InvalidOperationException("außen", New ArgumentException(fontMessage))))
         Assert.Equal(2, interactions.Questions.Count)
         ' The question quotes the font name taken from the message.
         Assert.Contains("""Arial"" beschädigt", interactions.Questions(0))

         ' Any other exception goes on to the crash dialog
         Assert.False(HandleKnownCrashIssues(New ArgumentException("Der Wert darf nicht NULL sein.")))
         ' Same text on an IOException is not handled, so the match depends on the exception type
         ' as well as the message.
         Assert.False(HandleKnownCrashIssues(New IOException(fontMessage)))
         Assert.Equal(2, interactions.Questions.Count)
      Finally
         ' Context is shared static state, so other tests must see the previous interactions
         ' again.
         Context.Interactions = before
      End Try
   End Sub

   Private Shared Function HandleKnownCrashIssues(ex As Exception) As Boolean
      ' Programm is reached by name through reflection; passing True makes a missing type throw
      ' here.
      Dim programm = GetType(StartupTasks).Assembly.GetType("FormPrinter.Gui_FP.Bootstrap.Programm", True)
      Dim method = programm.GetMethod("HandleKnownCrashIssues", BindingFlags.NonPublic Or BindingFlags.Static)
      ' Nothing is the target because the method is Shared; the boxed Boolean result is unboxed.
      Return CBool(method.Invoke(Nothing, {ex}))
   End Function

   ''' <summary> Answers every question with No (so no browser opens) and keeps it. </summary>
   Private Class AskingInteractions
      Implements IUserInteractions

      ''' <summary>
      ''' Questions are kept in the order asked, so Questions(0) belongs to the first call.
      ''' </summary>
      Public ReadOnly Questions As New List(Of String)

      Public Sub InformUser(msg As String, level As NotificationLevel) Implements IUserInteractions.InformUser
      End Sub

      Public Function InformUserWithAbort(msg As String, level As NotificationLevel) As Boolean Implements IUserInteractions.InformUserWithAbort
         Return False
      End Function

      Public Function AskUser(question As String, Optional level As NotificationLevel = NotificationLevel.Normal) As Boolean Implements IUserInteractions.AskUser
         Questions.Add(question)
         ' Answering No keeps the handler from opening a browser.
         Return False
      End Function

      Public Function AskUserWithAbort(question As String, level As NotificationLevel) As Object Implements IUserInteractions.AskUserWithAbort
         Return False
      End Function

      Public Sub RequestUserToRetry(msg As String, level As NotificationLevel) Implements IUserInteractions.RequestUserToRetry
      End Sub
   End Class
End Class
