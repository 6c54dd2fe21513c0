/*
 * Gives each test its own temporary folder, whose devices and log files are handed to the pad
 * library through the STPADLIB_DEVICES and STPADLIB_LOG environment variables. A test builds
 * StandIn with pad lines, may rewrite them with SetPads, reads the log, and disposes it to delete
 * the folder. PenControl hosts the control on a shown form so that simulated drags and rendering
 * to a bitmap work. Environment variables are shared by the whole process, so test parallelization
 * is turned off for the assembly.
 */
using System;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;

[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace obsanor.STPadLibNet.Tests
{
    /// <summary>
    /// Points the stand-in pad library at a devices file and a log file of the test's own.
    /// </summary>
    internal sealed class StandIn : IDisposable
    {
        public const string AlphaUsb = "31 A0001 1.0.4 0";
        public const string OmegaUsb = "11 O0002 2.1.0 0";
        public const string GammaVcom = "16 G0003 1.2.0 3";
        public const string DeltaUsb = "21 D0004 1.0.0 0";
        public const string SigmaVcom = "2 S0005 1.5.2 4";

        /// <summary>
        /// A GUID in "N" format (32 hex digits, no dashes) makes each instance's folder name
        /// distinct, so separate tests never share files.
        /// </summary>
        private readonly string m_Folder = Path.Combine(Path.GetTempPath(), "stpadlib-" + Guid.NewGuid().ToString("N"));

        public StandIn(params string[] pads)
        {
            Directory.CreateDirectory(m_Folder);
            Environment.SetEnvironmentVariable("STPADLIB_DEVICES", Path.Combine(m_Folder, "devices.txt"));
            Environment.SetEnvironmentVariable("STPADLIB_LOG", Path.Combine(m_Folder, "log.txt"));
            SetPads(pads);
        }

        public string Folder
        {
            get { return m_Folder; }
        }

        public string[] Log
        {
            get
            {
                string path = Path.Combine(m_Folder, "log.txt");
                // Gives an empty array while the library has not yet written any log.
                return File.Exists(path) ? File.ReadAllLines(path) : new string[0];
            }
        }

        public void SetPads(params string[] pads)
        {
            // Overwrites the file with one pad per line; calling it with no pads leaves an empty
            // file.
            File.WriteAllLines(Path.Combine(m_Folder, "devices.txt"), pads);
        }

        // Waits, pumping the window messages, until the condition holds or five seconds have passed.
        public static bool WaitFor(Func<bool> condition)
        {
            // The condition is checked before the deadline, so it runs at least once; at 20 ms per
            // pass, that allows roughly 250 checks.
            DateTime until = DateTime.Now.AddSeconds(5);
            while (!condition())
            {
                if (DateTime.Now > until)
                {
                    return false;
                }
                // Lets queued window messages run, so work that depends on them can change what
                // the condition sees.
                Application.DoEvents();
                Thread.Sleep(20);
            }
            return true;
        }

        public void Dispose()
        {
            // The recursive delete also removes the devices and log files.
            Directory.Delete(m_Folder, true);
        }
    }

    /// <summary>
    /// An STPadLibControl on a shown form, moved by the pen as a user's mouse drags move it.
    /// </summary>
    internal sealed class PenControl : STPadLibControl
    {
        private readonly Form m_Form = new Form();

        public PenControl(int width, int height)
        {
            m_Form.ClientSize = new Size(width, height);
            Size = new Size(width, height);
            m_Form.Controls.Add(this);
            m_Form.Show();
        }

        public void Drag(params Point[] points)
        {
            // Needs at least one point. A single point gives a press and a release at the same
            // spot with no moves.
            OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, points[0].X, points[0].Y, 0));
            for (int i = 1; i < points.Length; i++)
            {
                OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, points[i].X, points[i].Y, 0));
            }
            OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, points[points.Length - 1].X, points[points.Length - 1].Y, 0));
        }

        public Bitmap Painted()
        {
            Bitmap bitmap = new Bitmap(Width, Height);
            DrawToBitmap(bitmap, new Rectangle(0, 0, Width, Height));
            return bitmap;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && !m_Form.IsDisposed)
            {
                // The control is taken off the form first, because disposing a form also disposes
                // the controls it still holds.
                m_Form.Controls.Remove(this);
                m_Form.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
