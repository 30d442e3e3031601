''' <summary>
''' Marker attribute that applies only to parameters and carries no data or behavior.
''' </summary>
<AttributeUsage(AttributeTargets.Parameter)> _
Public Class COTLangIgnore : Inherits Attribute : End Class
