Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Threading
Imports SellaVia.DataBase
Imports HIT.Contract

''' <summary>
''' Implement a background worker base to calcluate a check sum object
''' </summary>
''' <remarks></remarks>
Public MustInherit Class AChecksumBackgroundWorkerBase
    Inherits AChecksumProviderBase

#Region "fields"

    ''' <summary>
    ''' The current worker; the Worker setter replaces it whenever a busy run is abandoned in
    ''' CalculateCheckSum.
    ''' </summary>
    Private m_worker As BackgroundWorker = Nothing
    Private m_stopWatch As New Stopwatch

#End Region

#Region "ctor"

    ''' <summary>
    '''   Create a new instance
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Assigning through the property attaches the DoWork and RunWorkerCompleted handlers
        ' and enables cancellation.
        Worker = New BackgroundWorker()
    End Sub

#End Region

#Region "properties"

    ''' <summary>
    ''' Gets or sets the worker.
    ''' </summary>
    ''' <value>The worker.</value>
    ''' <remarks></remarks>
    Protected Property Worker As BackgroundWorker
        <DebuggerStepThrough>
        Get
            Return m_worker
        End Get
        Set(Value As BackgroundWorker)
            ' Handlers are detached from the old worker only when it is idle. A busy worker
            ' keeps them, so its own RunWorkerCompleted still reaches OnCompleted, which then
            ' detaches and disposes it.
            If (Value IsNot Worker) Then

                'Remove the Eventhandler
                If Worker IsNot Nothing AndAlso (Not Worker.IsBusy) Then
                    RemoveHandler Worker.DoWork, AddressOf OnDoWork
                    RemoveHandler Worker.RunWorkerCompleted, AddressOf OnCompleted
                End If

                'Set the variable
                m_worker = Value

                'Add the eventhandler
                If (Worker IsNot Nothing) Then
                    AddHandler Worker.DoWork, AddressOf OnDoWork
                    AddHandler Worker.RunWorkerCompleted, AddressOf OnCompleted
                    ' Without this, the CancelAsync call in CalculateCheckSum would throw
                    ' InvalidOperationException.
                    Worker.WorkerSupportsCancellation = True
                End If
            End If
        End Set

    End Property

#End Region

#Region "methods"

    Public Overrides Sub Await()
        While (Worker.IsBusy)
            ' Each pass processes the dispatcher work queued ahead of Background priority. A
            ' caller on the UI thread therefore keeps that thread's queue moving while it
            ' waits for the worker to go idle.
            Dispatcher.CurrentDispatcher.Invoke(DispatcherPriority.Background, New ThreadStart(Sub()
                                                                                               End Sub))
            Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Calculates the check sum of the database.
    ''' </summary>
    ''' <param name="dataBase">The data base.</param>
    ''' <remarks></remarks>
    Protected Overrides Sub CalculateCheckSum(dataBase As IHitDataBase)

        'If the worker is buyy cancel it
        If Worker.IsBusy Then
            ' A busy BackgroundWorker cannot be started again. The running one is asked to
            ' stop and a fresh worker takes over. The old one still completes and is cleaned
            ' up in OnCompleted.
            Worker.CancelAsync()

            Worker = New BackgroundWorker()
        End If

        'Start the worker asynchron with the hit data of the database
        Worker.RunWorkerAsync(dataBase)
    End Sub

    Protected Overrides Sub AddCheckSumChangedHandler(handler As EventHandler)
        MyBase.AddCheckSumChangedHandler(handler)

        ' A late subscriber is notified at once when a checksum already exists and no
        ' calculation is running.
        If (Not Worker.IsBusy AndAlso String.IsNullOrEmpty(CheckSum) = False) Then
            fireEventHandler(handler)
        End If
    End Sub

    ''' <summary>
    ''' Is called on the complete asynchron Thread
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnDoWork(sender As Object, args As DoWorkEventArgs)
        ' Restarted for every run, so the logged time covers only the latest run.
        m_stopWatch = Stopwatch.StartNew()

        Dim checkResistance As String = String.Empty
        Dim database As IHitDataBase = CType(args.Argument, IHitDataBase)
        Dim work As BackgroundWorker = CType(sender, BackgroundWorker)

        'create the connection string
        Dim connectionString As String = database.GetDataBaseFileName()

        ' The exception ends the run and reaches OnCompleted as args.Error, so no checksum
        ' event is fired.
        If (String.IsNullOrWhiteSpace(connectionString)) Then Throw New ArgumentNullException("database.GetDataBaseFileName()")

        'create the Database read
        Using ms As New DataBaseReader(connectionString, DataBaseTypes.Access, userInfo:=New UserInfo("Admin", "<database password>"))
            ms.KeepOpen = True
            ms.ThrowException = True

            'Add the Hit 2.0 values
            If database.AllowHIT2 Then
                ' The table is read only when AllowHIT2 is set. Otherwise checkResistance
                ' stays empty and that empty text is hashed.
                checkResistance &= GetChecksum("TAB_ELEMENT_RESISTANCE", ms, work, args)
            End If
        End Using

        ' A cancelled run leaves the previous checksum in place. Interlocked.Exchange
        ' publishes the new value in one step for readers on other threads.
        If args.Cancel = False Then
            'Set the checkSum of the database.
            Interlocked.Exchange(m_checkSum, GetChecksum(checkResistance))
        End If
    End Sub


    ''' <summary>
    ''' Is called on the complete asynchron Thread (hopefully).
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnCompleted(sender As Object, args As RunWorkerCompletedEventArgs)
        ' Cancelled workers are detached and disposed here because the setter leaves busy
        ' workers attached when it replaces them.
        If (args.Cancelled) Then
            Dim _worker = TryCast(sender, BackgroundWorker)

            If _worker IsNot Nothing Then
                RemoveHandler _worker.DoWork, AddressOf OnDoWork
                RemoveHandler _worker.RunWorkerCompleted, AddressOf OnCompleted

                _worker.Dispose()
            End If
        ElseIf args.Error Is Nothing Then
            ' Runs that ended with an error neither stop the timer nor fire the changed event.
            m_stopWatch.Stop()

            Console.WriteLine($"Checksum time:{m_stopWatch.Elapsed.ToString()}")
            'Fire the checksum changed event
            fireChecksumChanged()
        End If
    End Sub


    ''' <summary>
    ''' Joins the text of every cell, row by row. Cancellation is checked once after the table
    ''' is loaded and again after each row. A cancel request therefore stops at the next row
    ''' boundary, returning a partial string with args.Cancel set.
    ''' </summary>
    Protected Overloads Overridable Function GetChecksum(tableName As String, connection As DataBaseReader, worker As BackgroundWorker, args As DoWorkEventArgs) As String
        Dim cs = String.Empty
        Dim command As String = $"SELECT * FROM {tableName}"

        Dim dt As DataTable = connection.readDataTable(command, "ChecksumTab")
        args.Cancel = worker.CancellationPending

        Dim counter As Integer = 0
        While args.Cancel = False AndAlso counter < dt.Rows.Count
            For i = 0 To dt.Columns.Count - 1
                cs &= dt.Rows(counter).Item(i).ToString()
            Next
            counter += 1
            args.Cancel = worker.CancellationPending
        End While

        Return cs
    End Function

#End Region

End Class
