using System.Windows.Forms;

namespace SyraLia.Skenovna2
{
    /// <summary>
    /// ProgressBar, který lze nastavovat i z jiného vlákna, než ve kterém byl vytvořen
    /// </summary>
    public class progressBarThread
    {
        private ProgressBar progressBar;

        public progressBarThread(ProgressBar ProgressBar)
        {
            progressBar = ProgressBar;
        }

        private void Run(MethodInvoker action)
        {
            if (progressBar.InvokeRequired)
                progressBar.Invoke(action);
            else
                action();
        }

        public void setValue(int value)
        {
            Run(delegate { progressBar.Value = value; });
        }

        public void setMaximum(int value)
        {
            Run(delegate { progressBar.Maximum = value; });
        }

        public void performStep()
        {
            Run(delegate { progressBar.PerformStep(); });
        }
    }

    /// <summary>
    /// Label, jehož text lze měnit i z jiného vlákna
    /// </summary>
    public class labelThread
    {
        private Label label;

        public labelThread(Label Label)
        {
            label = Label;
        }

        public void setText(string text)
        {
            if (label.InvokeRequired)
                label.Invoke((MethodInvoker)delegate { label.Text = text; });
            else
                label.Text = text;
        }
    }
}
