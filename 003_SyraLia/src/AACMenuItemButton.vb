Option Explicit On
Option Strict On

Public Class AACMenuItemButton
  Inherits AACMenuItem

  Public Sub New(ByVal DisplayName As String)
    MyBase.New(DisplayName)
  End Sub

  ''' <summary>
  ''' Gives an empty display name.
  ''' </summary>
  Public Sub New()
    Me.New(String.Empty)
  End Sub

  ''' <summary>
  ''' Delegát pro událost MenuItemClick
  ''' </summary>
  Public Delegate Sub MenuItemClickEventHandler(ByVal sender As Object, ByVal e As EventArgs)

  ''' <summary>
  ''' Událost se vyvolá při kliknutí na tlačítko v menu
  ''' </summary> 
  Public Event MenuItemClick As MenuItemClickEventHandler

  ''' <summary>
  ''' Vyvolá událost MenuItemClick
  ''' </summary>
  ''' <remarks>
  ''' Tato metoda je pouze vyvolá událost, tím, že kontrolky mají událost schovanou a metoda je public, tak ji je možné provolávat 
  ''' z kterékoliv části aplikace, tj ikdyž je kontrolka schována, tak ji lze nasimulovat kliknutí na kontrolku.
  ''' </remarks>
  Public Sub RaiseMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)

    ' With no handler attached nothing happens. Anyone holding the button can raise a click,
    ' passing their own sender, even when the control is hidden.
    RaiseEvent MenuItemClick(sender, e)

  End Sub

End Class
