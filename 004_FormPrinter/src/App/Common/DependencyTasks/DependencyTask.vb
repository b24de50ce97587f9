Namespace App.Common.DependencyTasks

   ''' <summary>
   ''' One named task of a DependencyTaskBuilder. The fluent methods return the task itself, e.g.
   ''' builder.Perform("b", b).After("a").SkipOnFailure().
   ''' </summary>
   Public Class DependencyTask
      Private ReadOnly _dependencies As New List(Of String)

      Friend Sub New(name As String, action As Action)
         Me.Name = name
         Me.Action = action
      End Sub

      Public ReadOnly Property Name As String
      Public ReadOnly Property Action As Action

      ''' <summary> Names of the tasks that must have finished before this one starts. </summary>
      Public ReadOnly Property Dependencies As IReadOnlyList(Of String)
         Get
            Return _dependencies
         End Get
      End Property

      ''' <summary> A failure is logged and the run goes on as if the task had finished. </summary>
      Public ReadOnly Property IsSkippedOnFailure As Boolean

      ''' <summary> The task runs on the thread that called Run (the STA thread of Main). </summary>
      Public ReadOnly Property IsStaThreadOnly As Boolean

      Public Function After(ParamArray taskNames As String()) As DependencyTask
         _dependencies.AddRange(taskNames)
         Return Me
      End Function

      Public Function SkipOnFailure() As DependencyTask
         _IsSkippedOnFailure = True
         Return Me
      End Function

      Public Function StaThreadOnly() As DependencyTask
         _IsStaThreadOnly = True
         Return Me
      End Function

      Public Overrides Function ToString() As String
         Return Name
      End Function
   End Class
End Namespace
