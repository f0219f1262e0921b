/*
 * Shows a custom wait cursor for the whole application until disposed, then restores the prior
 * override.
 */
using System;
using System.Windows.Input;

public sealed class WaitHourGlass : IDisposable
{
    private Cursor previousCursor;
    private Cursor waitCursor;
    public WaitHourGlass() {
        // Keeping the prior value, possibly null, lets nested instances unwind in reverse order.
        previousCursor = Mouse.OverrideCursor;
        waitCursor = new Cursor(AppDomain.CurrentDomain.BaseDirectory + StringTable.StringTable.e6FBeOXFMA(24036));
        Mouse.OverrideCursor = waitCursor;
    }
    public void Dispose() {
        Mouse.OverrideCursor = previousCursor;
        waitCursor.Dispose();
    }
}
