''' <summary>
''' Eingabeart eines Feldes (cAnalogbalken, CTimeLine); die Schieber liegen über Dialog.
''' </summary>
Public Enum InputMethod
    NoInput
    Dialog
    Slider_ohne_Icon
    Slider_mit_Icon
End Enum
