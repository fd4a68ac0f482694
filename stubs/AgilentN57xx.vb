' Stand-in for the supply's IVI driver and the supply behind it: a simulated N5741A with one output.
' It answers only at the resource that N57XX_RESOURCE names.
Namespace AgilentN57xxLib

    Public Class AgilentN57xx
        Public ReadOnly Property IviDCPwr As New AgilentN57xxDCPwr
        Public ReadOnly Property Identity As New AgilentN57xxIdentity
        Public ReadOnly Property Utility As AgilentN57xxUtility
        Public Property Initialized As Boolean
        Friend Shared Session As String

        Public Sub New()
            Utility = New AgilentN57xxUtility(IviDCPwr)
        End Sub

        ''' <summary>
        ''' IdQuery is ignored in this stub, whereas the real IVI driver queries the instrument's
        ''' identity and checks it when IdQuery is true.
        ''' </summary>
        Public Sub Initialize(ByVal ResourceName As String, ByVal IdQuery As Boolean, ByVal Reset As Boolean)
            If Session = ResourceName Then Throw New Exception(ResourceName & " is in use by another session")
            Answer(ResourceName)
            If Reset Then Utility.Reset()
            Session = ResourceName
            Initialized = True
        End Sub

        Friend Shared Sub Answer(ByVal ResourceName As String)
            If ResourceName <> Environment.GetEnvironmentVariable("N57XX_RESOURCE") Then
                Throw New Exception("No instrument answers at " & ResourceName)
            End If
        End Sub

        Public Sub Close()
            Session = Nothing
            Initialized = False
        End Sub
    End Class

    Public Class AgilentN57xxDCPwr
        Public ReadOnly Property Outputs As New AgilentN57xxOutputs
        Public ReadOnly Property Trigger As New AgilentN57xxTrigger(Outputs.Output)
    End Class

    Public Class AgilentN57xxOutputs
        Friend ReadOnly Output As New AgilentN57xxOutput

        ''' <summary>
        ''' Index is ignored here and the name is always "Output1"; the real driver returns the name
        ''' of the output at that index.
        ''' </summary>
        Public Function Name(ByVal Index As Integer) As String
            Return "Output1"
        End Function

        Public Function Item(ByVal OutputName As String) As IIviDCPwrOutput
            Return Output
        End Function
    End Class

    Public Class AgilentN57xxOutput
        Implements IIviDCPwrOutput

        Public Property VoltageLevel As Double Implements IIviDCPwrOutput.VoltageLevel
        Public Property CurrentLimit As Double Implements IIviDCPwrOutput.CurrentLimit
        Public Property TriggeredVoltageLevel As Double Implements IIviDCPwrOutput.TriggeredVoltageLevel
        Public Property Enabled As Boolean Implements IIviDCPwrOutput.Enabled

        ''' <summary>
        ''' Gives back the set VoltageLevel, or 0 while disabled, instead of reading a measurement
        ''' from the supply.
        ''' </summary>
        Public Function Measure(ByVal MeasurementType As IviDCPwrMeasurementTypeEnum) As Double Implements IIviDCPwrOutput.Measure
            AgilentN57xx.Answer(AgilentN57xx.Session)
            Return If(Enabled, VoltageLevel, 0)
        End Function
    End Class

    Public Class AgilentN57xxTrigger
        Private ReadOnly Output As AgilentN57xxOutput
        Friend Armed As Boolean

        Public Sub New(ByVal Output As AgilentN57xxOutput)
            Me.Output = Output
        End Sub

        Public Sub Initiate()
            Armed = True
        End Sub

        Public Sub SendSoftwareTrigger()
            If Armed Then Output.VoltageLevel = Output.TriggeredVoltageLevel
            Armed = False
        End Sub
    End Class

    Public Class AgilentN57xxUtility
        Private ReadOnly DCPwr As AgilentN57xxDCPwr

        Public Sub New(ByVal DCPwr As AgilentN57xxDCPwr)
            Me.DCPwr = DCPwr
        End Sub

        Public Sub Reset()
            With DCPwr.Outputs.Output
                .Enabled = False
                .VoltageLevel = 0
                .CurrentLimit = 0
                .TriggeredVoltageLevel = 0
            End With
            DCPwr.Trigger.Armed = False
        End Sub
    End Class

    Public Class AgilentN57xxIdentity
        Public ReadOnly Property InstrumentManufacturer As String = "Agilent Technologies"
        Public ReadOnly Property InstrumentModel As String = "N5741A"
        Public ReadOnly Property InstrumentFirmwareRevision As String = "1.0 (simulated)"
    End Class

End Namespace
