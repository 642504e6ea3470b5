' A base class for work that runs on its own thread. The constructor creates an unstarted thread
' bound to RunWorker, StartWorker starts it, and RunWorker logs start and end around the
' overridable Process. Subclasses must override Process, because the base version throws.
' ItemProcessed handlers run on whichever thread calls RaiseItemProcessed.
Namespace Designer
	Public Class ProcessingThreadBase
		Friend ContextBacking As SectionHandler
		Friend WorkerThread As System.Threading.Thread

		Friend Event ItemProcessed As ItemProcessedHandler

		Friend Delegate Sub ItemProcessedHandler(ByVal args As AppCreator)

		Friend Sub New()
			ContextBacking = Nothing
			WorkerThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf RunWorker))
			WorkerThread.Name = "BaseProcessingThread" & CStr(DesignerUtilities.NextCallNumber(False))
		End Sub

		Friend Property Context() As SectionHandler
			Get
				Return ContextBacking
			End Get
			Set(ByVal value As SectionHandler)
				ContextBacking = value
			End Set
		End Property

		Friend ReadOnly Property ProcessingThread() As System.Threading.Thread
			Get
				Return WorkerThread
			End Get
		End Property

		Friend Overridable Sub StartWorker()
			' A Thread can be started only once, so StartWorker works once per instance.
			WorkerThread.Start()
		End Sub

		Protected Overridable Sub Process()
			Throw New Exception("Invalid Call.")
		End Sub

		Protected Sub RunWorker()
			DesignerUtilities.GetExistingLogFilePath("Start " & System.Threading.Thread.CurrentThread.Name)
			' If Process throws, the closing log line is skipped.
			Process()
			DesignerUtilities.GetExistingLogFilePath("End " & System.Threading.Thread.CurrentThread.Name)
		End Sub

		Friend Sub RaiseItemProcessed(ByVal args As AppCreator)
			RaiseEvent ItemProcessed(args)
		End Sub
	End Class
End Namespace
