using System;
using System.Windows.Input;

/// <summary>
/// Use in a using block so the earlier override cursor is restored even if the work throws.
/// </summary>
public sealed class WaitHourGlass : IDisposable
{
    private Cursor previousCursor;
    public WaitHourGlass() {
        // Saved first so nested instances restore each other in reverse order.
        previousCursor = Mouse.OverrideCursor;
        Mouse.OverrideCursor = new Cursor(AppDomain.CurrentDomain.BaseDirectory + StringTable.StringTable.e6FBeOXFMA(24036));
    }
    public void Dispose() {
        Mouse.OverrideCursor = previousCursor;
    }
}
