/// <summary>
/// Steps of the main window: nothing open, database side (T) open, provider side (P) open, both open,
/// compare running, and busy loading (message shown).
/// </summary>
internal enum ViewState
{
    IntroStep,
    TStep,
    PStep,
    CompareStep,
    CompareRunning,
    MessageStep
}
