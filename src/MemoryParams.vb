''' <summary>
''' Структура для параметров в памяти
''' </summary>
Public Class MemoryParams
    ''' <summary>
    ''' начальный адрес для чтения значения
    ''' </summary>
    Public MemoryFirstAddr As Integer
End Class
