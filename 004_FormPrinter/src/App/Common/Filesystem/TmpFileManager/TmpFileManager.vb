Namespace App.Common.Filesystem.TmpFileManager
	''' <summary>
	''' Provides access to functions that handle internal tmp files.
	''' </summary>
	''' <remarks>
	''' We can think on extending the SimpleTmpFileManager into a more sophisticated tmpFileManager,
	''' which could contain a List of advanced data (filesize,time of mounting/unmounting, type of file,...).
	'''  based on this data we can then improve the internal tmp-file handling at runtime and close
	'''  in time, or we try not to store tmp data in memory if it is barely useful, but expensive
	''' to write.
	''' </remarks>
	Public Interface TmpFileManager
		''' <summary>
		''' Registers the passed path as tmp file.
		''' </summary>
		Sub RegisterTmpFile(path As String)

		''' <summary>
		''' Removes the passed path from the list of tmp files and tries to delete it.
		''' </summary>
		''' <param name="path"></param>
		Sub ReleaseTmpFile(path As String)

		''' <summary>
		''' Releases all tmp files that are not still in use, and can again be removed.
		''' </summary>
		''' <param name="ownProcessToo">If true, the own process is checked to find
		''' unused tmp files to remove. Otherwise, only dalririo processes are checked.</param>
		''' <remarks>
		''' This is a very heavy thread-blocking operation, which might take more than one second
		''' depending on the system resources! Be careful!
		''' </remarks>
		Sub ReleaseUnusedTmpFiles(ownProcessToo As Boolean)
	End Interface
End Namespace
