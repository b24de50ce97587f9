Imports System.Collections.Generic
Imports FormPrinter.App.Common.Exceptions

Namespace App.Common.ChainTask
	''' <summary>
	''' Represents a single task in a "Task Chain".
	''' </summary>
	''' <remarks>
	''' <para>
	''' A "Task Chain" is a otherwise stateless sequence of tasks,
	''' i.e. there is no coordination or State between these tasks.
	''' For this, this represents also a collection of tasks,
	''' like for exampe a list or a queue.
	''' </para>
	''' <para>
	''' This interface expects the user to execute the following
	''' steps for the complete execution of this Task Chain:
	''' <list type="number">
	'''		<item>
	'''			Call InitializePerform on each individual task of
	'''			the Task Chain.
	'''		</item>
	'''		<item>
	'''			<para>For each data element of the initial collection data:</para>
	'''			<list type="number">
	'''				<item>
	'''					Retrieve the result of the first
	'''					Task Chain element by calling Perform with the current
	'''					input data element.
	'''				</item>
	'''				<item>
	'''					Pass the retrieved result to the second
	'''					element of the Task Chain.
	'''				</item>
	'''				<item>
	'''					Retrieve the result of the last 
	'''					Task Chain element by calling Perform
	'''					with the previous result as input.
	'''				</item>
	'''				<item>
	'''					Return the result of the last
	'''					Task Chain element to the caller.
	'''				</item>
	'''			</list>
	'''		</item>
	'''		<item>
	'''			When the complete collection was processed, execute the Close 
	'''			method of each individual task of this Task Chain in order.
	'''		</item>
	''' </list>
	''' </para>
	''' <para>
	''' Every implementation of this interface has to take into account 
	''' whether the collection or the execute actually deliver output before 
	''' executing the Close method.
	''' </para>
	''' </remarks>
	Public Interface IChainTask(Of TData, In TArg, Out TResult)
		''' <summary>
		''' Do the initial setup work that is required before
		''' calling follow up tasks.
		''' </summary>
		''' <param name="allData">Recieve the initial collection data that will be processed in the next method</param>
		''' <exception cref="FormPrinter.App.Common.Exceptions.FormPrinterException">if
		''' the setup fails to initialize the complete Task Chain.
		''' </exception>
		Sub InitializePerform(allData As IEnumerable(Of TData))

		''' <summary>
		''' Retrieve the result of the current
		''' Task Chain element for the provided data element and argument.
		''' </summary>
		''' <param name="data">The data element to process.</param>
		''' <param name="arg">The argument, e.g. the previous task's result.</param>
		''' <returns>This Task Chain's result to the TData data argument.</returns>
		''' <exception cref="FormPrinter.App.Common.Exceptions.FormPrinterException">if
		''' the execution fails with given error.
		''' </exception>
		Function Perform(data As TData, arg As TArg) As TResult

		''' <summary>
		''' Does a final operation with the complete of all processed
		''' data.
		''' </summary>
		''' <param name="success">The result based on the execution.</param>
		''' <exception cref="FormPrinter.App.Common.Exceptions.FormPrinterException">if
		''' the closing fails.
		''' </exception>
		Sub Close(success As Boolean)
	End Interface
End Namespace
