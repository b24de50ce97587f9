' Adds and removes system-wide paper sizes through the core service while keeping two records: the
' sizes this instance added, and the persisted CustomPaperSizes in the settings. Each change calls
' the service first and then updates both records, so a service call that throws leaves both
' records untouched. Settings are saved after every change. Cleanup comes in two scopes: this
' instance's additions only, or every size listed in the settings.
Namespace App.Core.OutputTasks
    Public Class SystemPaperSizeConfigurator
        Implements App.Common.Print.ISystemPaperSizeConfigurator

        Private ReadOnly paperSizeCoreService As Common.Print.SystemPaperSizeCoreService
        ''' <summary>
        ''' Holds only the sizes added through this instance, while the settings list can hold more.
        ''' </summary>
        Private ReadOnly addedPaperSizes As New List(Of Common.Print.CustomPaperSizeMeta)
        Private ReadOnly config As Configuration.Settings

        Public Sub New(paperSizeCoreService As Common.Print.SystemPaperSizeCoreService, config As Configuration.Settings)
            If paperSizeCoreService Is Nothing Then Throw New ArgumentNullException("service")
            Me.paperSizeCoreService = paperSizeCoreService
            Me.config = config
        End Sub

        Public Sub AddSystemWidePaperSize(pSizeMeta As Common.Print.CustomPaperSizeMeta, format As Common.Utils.USizeF) Implements Common.Print.ISystemPaperSizeConfigurator.AddSystemWidePaperSize
            paperSizeCoreService.AddSystemWidePaperSize(pSizeMeta, format)
            addedPaperSizes.Add(pSizeMeta)
            config.CustomPaperSizes.Add(pSizeMeta)
            FlushConfig()
        End Sub

        Public Sub RemoveSystemWidePaperSize(pSizeMeta As Common.Print.CustomPaperSizeMeta) Implements Common.Print.ISystemPaperSizeConfigurator.RemoveSystemWidePaperSize
            paperSizeCoreService.RemoveSystemWidePaperSize(pSizeMeta)
            addedPaperSizes.Remove(pSizeMeta)
            config.CustomPaperSizes.Remove(pSizeMeta)
            FlushConfig()
        End Sub

        Public Sub RemoveAddedPaperSizes() Implements Common.Print.ISystemPaperSizeConfigurator.RemoveAddedPaperSizes
            Dim somethingWentWrong = False
            ' Iterates over a copy because entries are removed from the list inside the loop. A
            ' size that fails to be removed stays in both records, and the loop continues.
            For Each pSize In addedPaperSizes.ToArray()
                Try
                    paperSizeCoreService.RemoveSystemWidePaperSize(pSize)
                    addedPaperSizes.Remove(pSize)
                    config.CustomPaperSizes.Remove(pSize)
                Catch ex As Exception
                    somethingWentWrong = True
                End Try
            Next
            ' Saves even after failures, so removals that succeeded are persisted before the error
            ' is raised.
            FlushConfig()
            If somethingWentWrong Then Throw New InvalidOperationException("Nicht alle hinzugefügten Papierformate konnten entfernt werden")
        End Sub

        Public Sub RemoveAllAddedPaperSizesFromAllInstances() Implements Common.Print.ISystemPaperSizeConfigurator.RemoveAllAddedPaperSizesFromAllInstances
            For Each pSize In config.CustomPaperSizes
                Try
                    paperSizeCoreService.RemoveSystemWidePaperSize(pSize)
                Catch
                    'Swallow exception
                End Try
            Next
            ' Errors during removal were ignored, so sizes that could not be removed are dropped
            ' from the settings here as well.
            config.CustomPaperSizes.Clear()
            FlushConfig()
        End Sub

        Private Sub FlushConfig()
            config.Save_async()
        End Sub

    End Class
End Namespace
