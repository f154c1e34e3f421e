using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using GPRSFrm;
using Xunit;

namespace GPRS.Tests
{
    /// <summary>
    /// The program against the data-logger stand-in (stubs/device), started here on a link of its own; the test
    /// run needs the pty shim preloaded (stubs/device/shim.sh).
    /// </summary>
    public class DeviceTests
    {
        [Fact]
        public void HandshakeReadAndEraseAgainstTheDevice()
        {
            string root = AppDomain.CurrentDomain.BaseDirectory;
            while (!File.Exists(Path.Combine(root, "stubs/device/device.py")))
                root = Path.GetDirectoryName(root.TrimEnd('/'));
            string link = Path.Combine(Path.GetTempPath(), "ttyGPRS" + Guid.NewGuid().ToString("N").Substring(0, 8));
            using (Process device = Process.Start(new ProcessStartInfo("python3", "\"" + Path.Combine(root, "stubs/device/device.py") + "\" " + link) { UseShellExecute = false }))
            {
                try
                {
                    for (int i = 0; i < 100 && !File.Exists(link); i++)
                        Thread.Sleep(50);
                    GprsFrm.INIPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config.ini");
                    using (GprsFrm form = new GprsFrm())
                    {
                        IntPtr handle = form.Handle;
                        Assert.True(form.HandShake(link));
                        Label count = (Label)typeof(GprsFrm).GetField("lb_count", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                        Assert.Equal("130", count.Text);

                        form.GetData();
                        DataTable table = GprsFrm.ds.Tables[0];
                        Assert.Equal(131, table.Rows.Count);
                        Assert.Equal(new object[] { "1", "2020-5-7 8:0", "20.1", "40.1", "1000.03", "中" }, table.Rows[1].ItemArray);
                        Assert.Equal(new object[] { "130", "2020-5-8 5:30", "23", "41", "1003.9", "中" }, table.Rows[130].ItemArray);

                        Com.SerialPort port = (Com.SerialPort)typeof(GprsFrm).GetField("myCom", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                        form.AnalyzeBytes(port.Send(null, "Erasechip"));
                        Assert.True(form.IsErase);
                        port.Close();
                        Assert.True(form.HandShake(link));
                        Assert.Equal("0", count.Text);
                        port.Close();
                    }
                }
                finally
                {
                    device.Kill();
                }
            }
        }
    }
}
