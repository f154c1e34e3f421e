Namespace MelreRia
Partial Public Class DataExportButton
    Inherits CommBase
    '类标识符
    Public Const ClassId As String = "E2CD38E9-C2D5-4F0D-803C-3DD7170A9AB3"
    '接口标识d
    Public Const InterfaceId As String = "1B4A5D12-E3EB-4298-9D3A-81287CDFB46D"
    '事件标识符
    Public Const EventsId As String = "2B9B7846-555B-46AD-ADDC-269F81E7D401"
End Class
End Namespace
