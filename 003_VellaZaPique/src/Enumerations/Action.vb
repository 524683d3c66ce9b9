' Lists two choices; PiqueExceptionHandler's DefaultAction starts at TryAndContinue.
Option Explicit On

Namespace Enumerations
Public Enum Action
    TryAndContinue
    ExitImmediately
End Enum
End Namespace
