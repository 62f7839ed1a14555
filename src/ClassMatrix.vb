''' <summary>
''' The calculator's numerical library: FormNumber keeps one instance, Run_Function. Each group of
''' routines stands in its own partial file.
''' </summary>
Partial Public Class ClassMatrix
End Class
