' Tracks how many bytes each network interface has received and sent between samples. When
' CounterMonitor is constructed, it builds a CounterEntry for each interface instance except the
' one named MS TCP Loopback, gives it both counters, and takes a baseline sample. Callers then
' read Entries and call ComputeDeltas on each entry. After that, GetFirstDelta and GetSecondDelta
' report how much the raw values changed since that entry's previous sample.
Namespace App.Holders
    Module PerformanceCounterModule
        Class CounterMonitor
            Dim ValueClasses As New System.Collections.ArrayList

            Public Backlog As New System.Collections.ArrayList
            Sub New()


                LoadCounters()
            End Sub
            Private Sub LoadCounters()
                ' Clearing first means a reload replaces the entries instead of appending
                ' duplicates.
                ValueClasses.Clear()

                Dim instancenames() As String = New PerformanceCounterCategory("Network Interface").GetInstanceNames()
                Dim instance As String
                For Each instance In instancenames

                    If instance <> "MS TCP Loopback" Then
                        Dim pcx As New CounterEntry(instance)
                        pcx.ReceivedCounter = New PerformanceCounter("Network Interface", "Bytes Received/sec", instance)
                        pcx.SentCounter = New PerformanceCounter("Network Interface", "Bytes Sent/sec", instance)

                        ValueClasses.Add(pcx)
                        ' Taking the baseline here makes the first ComputeDeltas measure from
                        ' construction time rather than from zero.
                        pcx.CaptureBaseline()
                    End If
                Next

            End Sub


            Public ReadOnly Property Entries() As PerformanceCounterModule.CounterEntry()
                Get
                    Dim r() As PerformanceCounterModule.CounterEntry
                    ' Passing the element type makes ToArray return a typed array, which the cast
                    ' needs; the entry objects in it are the same ones the monitor holds.
                    r = CType(ValueClasses.ToArray(GetType(PerformanceCounterModule.CounterEntry)), PerformanceCounterModule.CounterEntry())
                    Return r
                End Get
            End Property
        End Class
        Class CounterEntry
            Friend Sub New(ByVal counterNameValue As String)
                CounterName = counterNameValue
            End Sub


            Friend CounterName As String
            ''' <summary>
            ''' The "first" fields track the received counter and the "second" fields track the sent
            ''' counter.
            ''' </summary>
            Private firstDelta As Long
            Private secondDelta As Long
            Private currentFirst As Long
            Private currentSecond As Long
            Private previousFirst As Long
            Private previousSecond As Long

            Friend ReceivedCounter As System.Diagnostics.PerformanceCounter
            Friend SentCounter As System.Diagnostics.PerformanceCounter
            Friend IsPrimed As Boolean
            Friend Sub CaptureBaseline()

                ' RawValue is the counter's raw cumulative value, not the per-second rate, so
                ' differences between samples give byte counts.
                previousFirst = ReceivedCounter.NextSample().RawValue
                previousSecond = SentCounter.NextSample().RawValue
                IsPrimed = True
            End Sub
            ''' <summary>
            ''' If CaptureBaseline has not run, the previous values are 0 and the first delta equals
            ''' the whole raw value.
            ''' </summary>
            Friend Sub ComputeDeltas()
                currentFirst = ReceivedCounter.NextSample().RawValue
                currentSecond = SentCounter.NextSample().RawValue

                ' For example, a previous value of 1000 and a current value of 1500 give 500; 1500
                ' then becomes the previous value for the next call.
                firstDelta = currentFirst - previousFirst
                secondDelta = currentSecond - previousSecond

                previousFirst = currentFirst
                previousSecond = currentSecond
            End Sub
            Public Overrides Function ToString() As String
                Return CounterName

            End Function
            Public ReadOnly Property Name() As String
                Get
                    Return CounterName
                End Get
            End Property


            Public Function GetFirstDelta() As Long
                Return firstDelta
            End Function


            Public Function GetSecondDelta() As Long
                Return secondDelta
            End Function

        End Class
    End Module
End Namespace
