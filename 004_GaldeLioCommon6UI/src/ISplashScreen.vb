' Declares a splash screen contract: progress text, fade-in, fade-out and logo-finish steps with
' matching wait members, load completion, closing, and toggling visibility.
Option Strict On
Option Explicit On


Public Interface ISplashScreen

    Property SplashInfo() As SplashScreen.SplashInfoClass
    Property ShowTopMost() As Boolean

    Sub SetCurrentAction(ByVal action As String)
    Sub WaitForFadeInToComplete()
    Sub FadeOut()
    Sub WaitForFadeOutToComplete()
    Sub FinishLogo()
    Sub WaitForFinishLogoToComplete()
    Sub LoadComplete()
    Sub Close()
    Sub MakeInvisible()
    Sub MakeVisible()

End Interface
