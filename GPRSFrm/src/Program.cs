using System;
using System.Windows.Forms;

namespace GPRSFrm {
    static class Program {
        /// <summary>
        /// 应用程序的主入口点。
        /// </summary>
        [STAThread]
        static void Main() {
            bool createdNew;
            // The mutex is named after the product and held by the using block until Run returns,
            // so any later launch sees createdNew false.
            using (new System.Threading.Mutex(true, Application.ProductName, out createdNew)) {
                if (createdNew) {
                    Application.EnableVisualStyles();
                    Application.SetCompatibleTextRenderingDefault(false);
                    Application.Run(new GprsFrm());
                } else {
                    MessageBox.Show("只允许启动一个程序!");
                }
            }                       
        }
    }
}
