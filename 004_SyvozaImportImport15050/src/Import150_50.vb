' Declares the Limits counts shown in the program's window title.
Option Strict On
Public Module Import150_50

  Public Enum Limits
    maxCoul = 150
    maxDetail = 50
    maxSCat = 50
  End Enum

End Module
