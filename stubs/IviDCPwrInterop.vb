' Stand-in for the IVI DCPwr class interop: only the members that the example calls.
Namespace Ivi.DCPwr.Interop

    Public Enum IviDCPwrMeasurementTypeEnum
        IviDCPwrMeasurementVoltage
    End Enum

    Public Interface IIviDCPwrOutput
        Property VoltageLevel As Double
        Property CurrentLimit As Double
        Property TriggeredVoltageLevel As Double
        Property Enabled As Boolean
        Function Measure(ByVal MeasurementType As IviDCPwrMeasurementTypeEnum) As Double
    End Interface

End Namespace
