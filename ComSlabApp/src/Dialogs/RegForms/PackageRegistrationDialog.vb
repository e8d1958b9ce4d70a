' Declares a dialog contract that signals when its registration input is valid.
Namespace Dialogs.RegForms
Public Interface PackageRegistrationDialog
    Event IsValid()
End Interface
End Namespace
