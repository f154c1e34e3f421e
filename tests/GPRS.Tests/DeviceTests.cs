/*
 * Runs GprsFrm against a Python script that serves the logger protocol on a freshly named device
 * path. The form handshakes, reads every record into the shared DataSet, erases, and is then fed
 * device-change messages so that its own port handling opens and closes the link. The form's
 * serial port is reached through its private myCom field.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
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
        /// <summary>Hands the form a port's device-change message as Windows sends it: a DEV_BROADCAST_PORT whose
        /// name follows its three UInt32 fields.</summary>
        static void DeviceChange(GprsFrm form, int change, string portName)
        {
            // The name is UTF-16 with a terminating null and sits after a 12-byte header. The
            // header's first field holds the total size, the second the device type, and the third
            // is reserved and set to zero.
            byte[] name = Encoding.Unicode.GetBytes(portName + "\0");
            IntPtr broadcast = Marshal.AllocHGlobal(12 + name.Length);
            try
            {
                Marshal.WriteInt32(broadcast, 0, 12 + name.Length);
                Marshal.WriteInt32(broadcast, 4, (int)GprsFrm.DBT_DEVTYP_PORT);
                Marshal.WriteInt32(broadcast, 8, 0);
                Marshal.Copy(name, 0, broadcast + 12, name.Length);
                object[] message = { Message.Create(form.Handle, GprsFrm.WM_DEVICE_CHANGE, (IntPtr)change, broadcast) };
                // WndProc is protected, so it is called through reflection. The buffer is freed in
                // finally only after the call returns, because the message points into it.
                typeof(GprsFrm).GetMethod("WndProc", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, message);
            }
            finally
            {
                Marshal.FreeHGlobal(broadcast);
            }
        }

        [Fact]
        public void HandshakeReadAndEraseAgainstTheDevice()
        {
            string root = AppDomain.CurrentDomain.BaseDirectory;
            // Climbs parent folders from the build output until the script is found. Trimming the
            // trailing '/' makes GetDirectoryName step up one level each time.
            while (!File.Exists(Path.Combine(root, "stubs/device/device.py")))
                root = Path.GetDirectoryName(root.TrimEnd('/'));
            string link = Path.Combine(Path.GetTempPath(), "ttyGPRS" + Guid.NewGuid().ToString("N").Substring(0, 8));
            using (Process device = Process.Start(new ProcessStartInfo("python3", "\"" + Path.Combine(root, "stubs/device/device.py") + "\" " + link) { UseShellExecute = false }))
            {
                try
                {
                    // Waits up to 100 × 50 ms, five seconds, for the script to create the link.
                    for (int i = 0; i < 100 && !File.Exists(link); i++)
                        Thread.Sleep(50);
                    GprsFrm.INIPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "config.ini");
                    using (GprsFrm form = new GprsFrm())
                    {
                        // Reading Handle creates the window that the device-change messages are
                        // addressed to.
                        IntPtr handle = form.Handle;
                        Assert.True(form.HandShake(link));
                        Label count = (Label)typeof(GprsFrm).GetField("lb_count", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                        Assert.Equal("130", count.Text);

                        form.GetData();
                        DataTable table = GprsFrm.ds.Tables[0];
                        // 130 records give 131 rows; the expected values show the first record at
                        // index 1 and the last at index 130.
                        Assert.Equal(131, table.Rows.Count);
                        Assert.Equal(new object[] { "1", "2020-5-7 8:0", "20.1", "40.1", "1000.03", "中" }, table.Rows[1].ItemArray);
                        Assert.Equal(new object[] { "130", "2020-5-8 5:30", "23", "41", "1003.9", "中" }, table.Rows[130].ItemArray);

                        Com.SerialPort port = (Com.SerialPort)typeof(GprsFrm).GetField("myCom", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                        // The erase reply goes through the same AnalyzeBytes path as other frames,
                        // and a fresh handshake afterwards reports zero records.
                        form.AnalyzeBytes(port.Send(null, "Erasechip"));
                        Assert.True(form.IsErase);
                        port.Close();
                        Assert.True(form.HandShake(link));
                        Assert.Equal("0", count.Text);
                        port.Close();

                        DeviceChange(form, GprsFrm.DBT_DEVICEARRIVAL, link);
                        // An arrival message for the link's name opens the form's port on that
                        // name. The removal message closes it and leaves the count unchanged.
                        Assert.True(port.IsOpen);
                        Assert.Equal(link, port.PortName);
                        DeviceChange(form, GprsFrm.DBT_DEVICE_REMOVE_COMPLETE, link);
                        Assert.False(port.IsOpen);
                        Assert.Equal("0", count.Text);
                    }
                }
                finally
                {
                    // Kill runs in finally, so the script does not outlive a failing test.
                    device.Kill();
                }
            }
        }
    }
}
