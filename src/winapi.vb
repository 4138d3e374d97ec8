'The Windows IME calls (imm32.dll) that Module1.IME_ON and IME_OFF make.
Module winapi
    Declare Function ImmGetContext Lib "imm32.dll" (ByVal hWnd As Integer) As Integer
    Declare Function ImmSetOpenStatus Lib "imm32.dll" (ByVal hIMC As Integer, ByVal fOpen As Integer) As Integer
    Declare Function ImmReleaseContext Lib "imm32.dll" (ByVal hWnd As Integer, ByVal hIMC As Integer) As Integer
End Module
