using System;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Windows.Forms;

namespace LotusManager
{
    /// <summary>
    /// Keeps one running copy of the program on this machine. The running copy listens on a port of the
    /// loopback address; a later start finds the port taken and hands over by connecting to it, upon which the
    /// running copy brings its window to the front.
    /// </summary>
    public static class SingleApplication
    {
        private const int Port = 48715;
        private static TcpListener listener;

        public static bool IsAlreadyRunning()
        {
            if (listener != null)
            {
                return false; // this process is the running copy
            }
            try
            {
                TcpListener l = new TcpListener(IPAddress.Loopback, Port);
                l.Start();
                listener = l;
            }
            catch (SocketException)
            {
                return true;
            }
            Thread thread = new Thread(Listen);
            thread.IsBackground = true;
            thread.Start();
            return false;
        }

        public static void SwitchToCurrentInstance()
        {
            try
            {
                using (TcpClient client = new TcpClient())
                {
                    client.Connect(IPAddress.Loopback, Port);
                }
            }
            catch (SocketException)
            {
                // the running copy has just ended
            }
        }

        private static void Listen()
        {
            while (true)
            {
                try
                {
                    listener.AcceptTcpClient().Close();
                    Form form = Application.OpenForms.Count > 0 ? Application.OpenForms[0] : null;
                    if (form != null)
                    {
                        form.BeginInvoke((MethodInvoker)delegate
                        {
                            if (form.WindowState == FormWindowState.Minimized)
                            {
                                form.WindowState = FormWindowState.Normal;
                            }
                            form.Activate();
                        });
                    }
                }
                catch (Exception)
                {
                    // a form closing meanwhile: nothing to bring to the front
                }
            }
        }
    }
}
