using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;

namespace obsanor.STPadLibNet.Example
{
    /// <summary>
    /// A host program's use of STPadLibControl: opens the first pad, shows a line of text on it and
    /// captures a signature, which Confirm saves as signature.png and Cancel erases; either then starts
    /// the next signature. Every event the control forwards, and every call it refuses, is written to
    /// the console.
    /// </summary>
    public class ExampleForm : Form
    {
        private readonly STPadLibControl m_Pad = new STPadLibControl();

        public ExampleForm()
        {
            Text = "STPadLibControl example";
            Button confirm = new Button { Text = "Confirm", Dock = DockStyle.Left };
            Button cancel = new Button { Text = "Cancel", Dock = DockStyle.Right };
            Panel buttons = new Panel { Dock = DockStyle.Bottom, Height = 30 };
            buttons.Controls.Add(confirm);
            buttons.Controls.Add(cancel);
            m_Pad.Dock = DockStyle.Fill;
            Controls.Add(m_Pad);
            Controls.Add(buttons);

            m_Pad.SignatureDataReceived += (sender, e) => Console.WriteLine("SignatureDataReceived " + e.xPos + " " + e.yPos + " " + e.pressure);
            m_Pad.SensorHotSpotPressed += (sender, e) => Console.WriteLine("SensorHotSpotPressed " + e.hotSpotId);
            m_Pad.SensorTimeoutOccured += (sender, e) => Console.WriteLine("SensorTimeoutOccured " + e.pointsCount);
            m_Pad.DisplayScrollPosChanged += (sender, e) => Console.WriteLine("DisplayScrollPosChanged " + e.xPos + " " + e.yPos);
            m_Pad.DeviceDisconnected += (sender, e) => Console.WriteLine("DeviceDisconnected " + e.index);
            confirm.Click += (sender, e) => { Report(Confirm); Report(m_Pad.SignatureStart); };
            cancel.Click += (sender, e) => { Report(() => m_Pad.SignatureCancel(EraseOption.Signature)); Report(m_Pad.SignatureStart); };

            m_Pad.DeviceSetComPort("HID;all;");
            m_Pad.DeviceOpen(0);
            m_Pad.ControlAppName = "STPadLibControl example";
            m_Pad.ControlBackColor = Color.White;
            m_Pad.ControlRectColor = Color.Gray;
            m_Pad.ControlPenColor = Color.DarkBlue;
            m_Pad.ControlPenWidth = 3;
            m_Pad.ControlMirrorDisplay = MirrorMode.Everything;
            ClientSize = new Size(m_Pad.DisplayWidth / 2, m_Pad.DisplayHeight / 2 + buttons.Height);
            m_Pad.DisplaySetText(10, 10, TextAlignment.Left, "Please sign below.");
            m_Pad.SignatureStart();
        }

        private void Confirm()
        {
            Console.WriteLine("SignatureConfirm " + m_Pad.SignatureConfirm());
            string path = Path.Combine(Environment.CurrentDirectory, "signature.png");
            m_Pad.SignatureSaveAsFileEx(path, 0, 0, 0, ImageFormat.Png, 3, Color.DarkBlue, SignatureImageFlag.None);
            Console.WriteLine("saved " + path);
        }

        // a call the pad library refuses is written to the console, as the events are
        private static void Report(Action call)
        {
            try
            {
                call();
            }
            catch (STPadException ex)
            {
                Console.WriteLine("STPadException " + ex.ErrorCode + " " + ex.Message);
            }
        }

        [STAThread]
        public static void Main()
        {
            Application.Run(new ExampleForm());
        }
    }
}
