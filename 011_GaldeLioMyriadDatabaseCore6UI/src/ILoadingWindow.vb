''' <summary>
''' A window whose content LoadingHostControl builds once the window is shown, behind its loading
''' overlay.
''' </summary>
Public Interface ILoadingWindow

    Property MyriadDatabase As MyriadDatabase

    ''' <summary>Builds the window's lists and views; called on the window's dispatcher.</summary>
    Sub InitialiseWindowContent()

End Interface
