namespace AxShowPieceExample
{
    using System;
    using System.IO;
    using System.Windows.Forms;
    using AxShowPieceLib;

    // Puts the ShowPiece control on a form, starts the preview of camera 0 and captures a
    // picture to a file when the button is pressed. Where the ActiveX control cannot be
    // created (no ActiveX under Mono), the error the control gives is shown instead.
    static class Program
    {
        [STAThread]
        static void Main()
        {
            var form = new Form { Text = "AxShowPiece example", Width = 660, Height = 560 };
            var showPiece = new AxShowPiece { Left = 10, Top = 10, Width = 620, Height = 440 };
            var status = new Label { Left = 10, Top = 490, Width = 620, Height = 20 };
            var capture = new Button { Text = "Capture", Left = 10, Top = 460, Width = 100 };
            string file = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "showpiece.jpg");
            capture.Click += (s, e) => Report(status, () => "CaptureImage returned " + showPiece.CaptureImage(file) + " for " + file);
            form.Controls.Add(capture);
            form.Controls.Add(status);
            form.Load += (s, e) =>
            {
                try
                {
                    form.Controls.Add(showPiece);
                }
                catch (NotSupportedException)
                {
                    // The ActiveX control cannot be created here; the wrapper stays uncreated.
                    form.Controls.Remove(showPiece);
                }
                Report(status, () => "StartPreview returned " + showPiece.StartPreview(0));
                Console.WriteLine(status.Text);
            };
            Application.Run(form);
        }

        static void Report(Label status, Func<string> action)
        {
            try
            {
                status.Text = action();
            }
            catch (Exception ex)
            {
                status.Text = ex.GetType().Name + ": " + ex.ToString().Split('\n')[0];
            }
        }
    }
}
