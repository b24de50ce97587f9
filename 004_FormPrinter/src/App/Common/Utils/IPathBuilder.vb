Imports System.Collections.Generic

Namespace App.Common.Utils
	''' <summary>
	''' Provides functionality to create a full file set with different paths
	''' and additionally support the normal file existence-checking work load.
	''' </summary>
	Public Interface IPathBuilder
		''' <summary>
		''' Gets the whole list of paths.
		''' </summary>
		ReadOnly Property Paths() As IEnumerable(Of FilePath)

		''' <summary>
		''' If there is not a single file that exists true,
		''' else false.
		''' </summary>
		ReadOnly Property NoFileExists() As Boolean

		''' <summary>
		''' If true, all paths are equal with the path pattern.
		''' </summary>
		ReadOnly Property AllPathEqualWithPathPattern() As Boolean

		''' <summary>
		''' Builds the paths based on a set of different index-lists (paths).
		''' </summary>
		''' <param name="indexes">The index-lists.</param>
		''' <exception cref="System.InvalidOperationException">If a format
		''' error exists (format of indexes and path pattern).</exception>
		Sub BuildPaths(indexes As IEnumerable(Of IEnumerable(Of String)))

		''' <summary>
		''' Can be used if the pathPattern contains no indexes, then the
		''' pathBuilder can react as if a pathPattern with only constant chars
		''' was passed.
		''' </summary>
		Sub SetPathsWithNoFileExists()
	End Interface

	''' <summary>
	''' Represents methods that can be runned without any additional argument.
	''' A startupTask would for example load the form-templates, set the gui item's elements,
	''' do the first setup work, without preparing the whole gui using 
	''' a form-template (formwork, customerData and so on).
	''' </summary>
	Public Delegate Sub StartupTask()
End Namespace
