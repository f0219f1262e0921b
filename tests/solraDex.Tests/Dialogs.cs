using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;

/// <summary>
/// Answers the program's message boxes while a test drives its forms: each box that opens is
/// recorded and closed with the next queued answer (OK when none is left).
/// </summary>
internal sealed class Dialogs : IDisposable
{
    public readonly List<string> Texts = new List<string>();
    private readonly Queue<DialogResult> answers;
    private readonly HashSet<Form> seen = new HashSet<Form>();
    private readonly System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 50 };
    public Func<Form, bool> Other;

    public Dialogs(params DialogResult[] answers)
    {
        this.answers = new Queue<DialogResult>(answers);
        timer.Tick += Tick;
        timer.Start();
    }

    private void Tick(object sender, EventArgs e)
    {


        foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
        {
            if (!f.Visible || seen.Contains(f)) continue;
            if (f.GetType().Name == "MessageBoxForm")
            {
                seen.Add(f);
                Texts.Add((string)f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(f));
                f.DialogResult = answers.Count > 0 ? answers.Dequeue() : DialogResult.OK;
            }
            else if (Other != null && Other(f))
            {
                seen.Add(f);
            }
        }
    }

    /// <summary>
    /// Answers the next folder or file picker with the path, or cancels it when path is null.
    /// </summary>
    public void Pick(string path)
    {
        Other = f =>
        {
            FieldInfo owner = f.GetType().GetField("owner", BindingFlags.NonPublic | BindingFlags.Instance);
            if (owner == null) return false;
            object dialog = owner.GetValue(f);
            if (dialog is FolderBrowserDialog)
                typeof(FolderBrowserDialog).GetField("selectedPath", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(dialog, path ?? "");
            else
                typeof(FileDialog).GetField("fileNames", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(dialog, path == null ? null : new[] { path });
            f.DialogResult = path == null ? DialogResult.Cancel : DialogResult.OK;
            return true;
        };
    }

    private bool absorbExit;

    /// <summary>
    /// On dispose, takes the quit that an Application.Exit leaves on the queue, so the test host's
    /// later dialogs still run.
    /// </summary>
    public void AbsorbExit()
    {
        absorbExit = true;
    }

    public static void PumpUntil(Func<bool> done, int milliseconds = 15000)
    {
        Stopwatch watch = Stopwatch.StartNew();
        while (!done() && watch.ElapsedMilliseconds < milliseconds)
        {
            Application.DoEvents();
            Thread.Sleep(10);
        }
    }

    public void Dispose()
    {
        timer.Dispose();
        if (absorbExit) Application.DoEvents();
    }
}

/// <summary>
/// Reaches a form's designer fields and handlers the way its own events do.
/// </summary>
internal static class Ui
{
    private const BindingFlags Any = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;

    public static T Get<T>(object owner, string name)
    {
        return (T)owner.GetType().GetField(name, Any).GetValue(owner);
    }

    public static object Call(object owner, string name, params object[] args)
    {
        try
        {
            return owner.GetType().GetMethod(name, Any).Invoke(owner, args);
        }
        catch (TargetInvocationException e)
        {
            throw e.InnerException;
        }
    }

    public static void Click(object owner, string handler)
    {
        Call(owner, handler, owner, EventArgs.Empty);
    }
}
