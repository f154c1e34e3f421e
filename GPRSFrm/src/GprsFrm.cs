/*
 * Main window of a serial-port data-logger reader. It finds the device by trying ports with a
 * handshake at load, on rescan, or when Windows reports a port arrival. It then reads the stored
 * records in batches into a shared DataSet, converts each raw channel value with formulas and
 * calibration pairs from config.ini, and exports the table to an .xls workbook. Every device reply
 * goes through AnalyzeBytes, which turns header frames into the table layout, erase
 * acknowledgements into IsErase, and data frames into rows. The static fields ds, chnlist, chc,
 * count and id link GetData on a pool thread to AnalyzeBytes on the UI thread, so a handshake must
 * come before reading or exporting. Promotions are shown from a local cache first and then
 * refreshed from a web service in the background.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using org.in2bits.MyXls;
using Com;
using GPRS;
using Newtonsoft.Json;
using GPRSFrm.Properties;

namespace GPRSFrm {
    /// <summary>
    /// Its fields hold the open connection, the channel layout from the last header frame and the
    /// progress of the current read, and most of its methods read or change them.
    /// </summary>
    public class GprsFrm : Form {
        #region 动态搜索串口
        /// <summary>
        /// These constants are the Windows WM_DEVICECHANGE message and the DBT_ codes that WndProc
        /// compares against the message's WParam and the broadcast's device type.
        /// </summary>
        public const int WM_DEVICE_CHANGE = 0x219;//设备状态改变
        public const int DBT_DEVICEARRIVAL = 0x8000;//检测已连接的
        public const int DBT_DEVICE_REMOVE_COMPLETE = 0x8004;//检测断开连接的
        public const uint DBT_DEVTYP_PORT = 3;

        /// <summary>
        /// Follows serial ports being plugged in or unplugged. Every message, handled or not, still
        /// goes on to base.WndProc at the end, so normal window processing continues.
        /// </summary>
        protected override void WndProc(ref Message m) {
            if (m.Msg == WM_DEVICE_CHANGE) { // 设备有变动
                switch ((int)m.WParam) {
                    case DBT_DEVICE_REMOVE_COMPLETE: { // 设备拔出
                        // LParam points to a broadcast whose leading header gives the device type,
                        // so only the header is read until the type is known to be a port.
                        DEV_BROADCAST_HDR devType = (DEV_BROADCAST_HDR)Marshal.PtrToStructure(m.LParam, typeof(DEV_BROADCAST_HDR));
                        // Only serial-port notifications are handled; other device types carry a
                        // different layout after the header.
                        if (devType.dbch_devicetype == DBT_DEVTYP_PORT) {
                            // The port name, as UTF-16 text, starts right after the three fixed
                            // UInt32 header fields (12 bytes) of the port broadcast.
                            string portName = Marshal.PtrToStringUni((IntPtr)((long)m.LParam + Marshal.SizeOf(typeof(DEV_BROADCAST_PORT_Fixed))));

                            // An empty PortName means no port is in use: either none was ever
                            // connected, or Disconnect or a failed handshake cleared it. In that
                            // case no removal can match.
                            if (!String.IsNullOrEmpty(myCom.PortName)) {
                                // Only removal of the port currently in use ends the read and
                                // disconnects; unplugging any other port is ignored.
                                if (portName == myCom.PortName) {
                                    addText("设备已断开!");
                                    // ReadFlag is cleared before disconnecting so that a running
                                    // GetData loop stops at its next check.
                                    ReadFlag = false;
                                    Disconnect();
                                }
                            }
                        }
                        break;
                    }
                    case DBT_DEVICEARRIVAL: { // 设备插入
                        DEV_BROADCAST_HDR devType = (DEV_BROADCAST_HDR)Marshal.PtrToStructure(m.LParam, typeof(DEV_BROADCAST_HDR));

                        if (devType.dbch_devicetype == DBT_DEVTYP_PORT) {
                            string portName = Marshal.PtrToStringUni((IntPtr)((long)m.LParam + Marshal.SizeOf(typeof(DEV_BROADCAST_PORT_Fixed))));
                            // An inserted port is tried only while no port is open, so an existing
                            // connection is never replaced.
                            if (!myCom.IsOpen) {
                                // On success the action buttons are enabled. On failure HandShake
                                // has already closed the port, so the next arrival can try again.
                                if (HandShake(portName)) {
                                    addText(String.Format("端口:{0}连接成功", portName));
                                    SetBtnEnable(true);
                                }
                                else {
                                    addText(String.Format("端口:{0}通讯失败", portName));
                                }
                            }
                        }
                        break;
                    }
                }
            }
            base.WndProc(ref m);
        }
        /// <summary>
        /// These are the leading fields shared by every device broadcast. dbch_devicetype decides
        /// how the rest of the structure is laid out.
        /// </summary>
        private struct DEV_BROADCAST_HDR {
            public UInt32 dbch_size;
            public UInt32 dbch_devicetype;
            public UInt32 dbch_reserved;
        }
        /// <summary>
        /// This struct is used only for its size, which is the offset from the start of a port
        /// broadcast to its port name.
        /// </summary>
        protected struct DEV_BROADCAST_PORT_Fixed {
            public UInt32 dbcp_size;
            public UInt32 dbcp_devicetype;
            public UInt32 dbcp_reserved;
        }
        #endregion



        /// <summary>
        /// This is the single serial connection shared by handshake, read, erase and the
        /// device-change handler. HandShake opens it on each candidate port and closes it when that
        /// port fails.
        /// </summary>
        private Com.SerialPort myCom;
        /// <summary>
        /// These are channel models from the last header frame. Entry i belongs to column
        /// channel(i+1), and AnalyzeBytes uses each model's AD formula, G section and JZNUM to
        /// convert raw values.
        /// </summary>
        public static List<Model> chnlist = new List<Model>();//通道设备 
        /// <summary>
        /// After a header frame this holds one table with columns id, time and channel1..channelN.
        /// Row 0 is the title row added by GetData and data rows follow it. A header frame must
        /// have filled it before GetData or ExportMyExcel run.
        /// </summary>
        public static DataSet ds;// 数据缓存
        /// <summary>
        /// Only AnalyzeBytes sets this, when it sees a header frame; HandShake clears it before
        /// sending and returns its value.
        /// </summary>
        private bool handshake_success = false;//握手成功
        /// <summary>
        /// This file holds the last raw JSON reply from the promotions service, next to the
        /// executable.
        /// </summary>
        public string SellerCachePath = AppDomain.CurrentDomain.BaseDirectory + "seller";
        public bool IsReading = false;//是否正在读取数据
        /// <summary>
        /// AnalyzeBytes sets this when an erase acknowledgement arrives, and bt_clear_Click checks
        /// it right after its Send.
        /// </summary>
        public bool IsErase = false;//是否成功擦除
        /// <summary>
        /// This is the channel count from the last header frame. It sizes titleArr, DATALOGNArr and
        /// the channel columns, and it is passed to GetDataList.
        /// </summary>
        public static int chc = 0;// 传感器个数
        /// <summary>
        /// These are the per-channel column titles that GetData writes into row 0 of the table.
        /// </summary>
        public string[] titleArr = null;//标题栏数组
        /// <summary>
        /// These are the bytes per record for each channel, from its DATALOGN key. Their sum sets
        /// the expected reply length in send_bytes_by_read and the split of each record in
        /// GetDataList.
        /// </summary>
        public int[] DATALOGNArr = null;//每个通道读取条数
        /// <summary>
        /// This keeps GetData's loop running. It is cleared by Stop, by device removal, by ten
        /// failed attempts and by the last batch. While it is set, bt_scan_Click refuses to rescan.
        /// </summary>
        public bool ReadFlag = false;//数据读取标志
        /// <summary>
        /// This is the number written into the id column of the next data row.
        /// </summary>
        public static int id = 1;// 数据编号
        /// <summary>
        /// Nonzero while a read command waits for a valid reply; AnalyzeBytes sets it back to 0,
        /// which is how GetData and Delay detect an answer.
        /// </summary>
        public static int count = 0; // 命令已发送标志
        /// <summary>
        /// startIndex and batchSize describe the batch currently requested; AnalyzeBytes checks a
        /// reply's record count against batchSize.
        /// </summary>
        private long startIndex = 0;//返回数据的起始索引
        private int batchSize = 0;//返回数据的条数
        /// <summary>
        /// Progress denominator, replaced by the record count from each header frame.
        /// </summary>
        private int Maximum = 100;
        /// <summary>
        /// Each channel's group name from the header frame is a section in this file. The section
        /// holds NAME, AD, DANWEI, JZNUM, DATALOGN and the numbered J/Z calibration keys.
        /// </summary>
        public static string INIPath = AppDomain.CurrentDomain.BaseDirectory + "config.ini";
        /// <summary>
        /// Cached promotions are shown and a refresh is queued here, before the port object exists.
        /// Device scanning waits for the Load event.
        /// </summary>
        public GprsFrm() {
            InitializeComponent();
            //初始化时进行
            GetSellerInfoByLocal();//检查本地是否有广告信息图片，如果有就显示；
            myCom = new Com.SerialPort();
        }
        /// <summary>
        /// 单项锁定
        /// </summary>
        /// <param name="jzdata">数据</param>
        /// <param name="g">传感器</param>
        /// <param name="jznum">校正值个数</param>
        /// <returns></returns>
        public static string GetJZVal(string jzdata, string g, int jznum) {
            // Scans J1..Jn for a key whose text equals jzdata exactly and returns the paired Z
            // value. With JZNUM 3 and J2 = "25", the input "25" returns Z2. If several J keys
            // match, the last one's Z wins. Because the comparison is on strings, "25" and "25.0"
            // do not match, and no match leaves the result empty.
            string val = string.Empty;
            //jznum为校正次数 次数从1开始,J1..Jn都要查
            for (int i = 1; i <= jznum; i++) {
                //从配置文件中取出校正前的数据
                string jz = OperateIniFile.ReadIniData(g, "J" + i, "", INIPath);
                if (jz.Equals(jzdata)) {
                    val = OperateIniFile.ReadIniData(g, "Z" + i, "", INIPath);
                }
            }
            return val;
        }
        /// <summary>
        /// 求出传感器数据
        /// </summary>
        /// <param name="val"></param>
        /// <param name="formula"></param>
        /// <returns></returns>
        public static string GetJZData(string val, string formula) {
            // Every "AD" in the formula is replaced by the raw reading and the text is evaluated
            // as JavaScript. For example, "AD*0.1" with "250" becomes "250*0.1", which evaluates
            // to "25". A non-numeric reading throws from float.Parse.
            string expr = formula.Replace("AD", float.Parse(val).ToString());
            // A new script engine is created for each value, so this runs once per channel of
            // every converted record.
            MSScriptControl.ScriptControl jsCompiler = new MSScriptControl.ScriptControlClass();
            jsCompiler.Language = "javascript";
            // Eval's result is turned into text, which is what goes into the table cells and what
            // GetJZVal compares against the J keys.
            return jsCompiler.Eval(expr).ToString();
        }

        /// <summary>
        /// Closing the window ends the whole process, which also stops pool threads that are still
        /// reading or exporting.
        /// </summary>
        private void GprsFrm_FormClosed(object sender, FormClosedEventArgs e) {
            try {
                if (myCom.IsOpen)
                    myCom.Close();
            } catch (Exception) {
            } finally {
                // The process ends here even if closing the port throws.
                Environment.Exit(0);
            }
        }
        #region 导出Excel
        /// <summary>
        /// Writes the shared ds table to a workbook on the calling thread, which is a pool thread
        /// when started from bt_export_Click. Progress goes to execelStatus through Invoke. Errors
        /// are shown in a message box and are not rethrown.
        /// </summary>
        public void ExportMyExcel(string fileName) {
            try {
                XlsDocument doc = new XlsDocument();
                doc.FileName = fileName;
                // xfTitle styles the merged caption in row 1, and xfData styles the heading cells
                // and every data cell.
                XF xfTitle = doc.NewXF(); //采用XF样式. 
                xfTitle.HorizontalAlignment = HorizontalAlignments.Centered;//HorizontalAlignments.Right... 
                xfTitle.VerticalAlignment = VerticalAlignments.Centered;
                xfTitle.UseBorder = true;
                xfTitle.TopLineStyle = 1;
                xfTitle.TopLineColor = Colors.Black;
                xfTitle.LeftLineColor = Colors.Black;
                xfTitle.LeftLineStyle = 1;
                xfTitle.RightLineStyle = 1;
                xfTitle.RightLineColor = Colors.Black;
                xfTitle.Font.FontName = "宋体";
                xfTitle.Font.Bold = true;
                xfTitle.Font.Height = 12 * 20;
                //
                XF xfHeader = doc.NewXF();
                xfHeader.HorizontalAlignment = HorizontalAlignments.Centered;
                xfHeader.VerticalAlignment = VerticalAlignments.Centered;
                xfHeader.UseBorder = false;
                xfHeader.TopLineStyle = 1;
                xfHeader.TopLineColor = Colors.Black;
                xfHeader.BottomLineStyle = 1;
                xfHeader.BottomLineColor = Colors.Black;
                xfHeader.LeftLineStyle = 1;
                xfHeader.LeftLineColor = Colors.Black;
                xfHeader.Pattern = 1;
                xfHeader.PatternBackgroundColor = Colors.Red;
                xfHeader.PatternColor = Colors.Default2F;
                //
                XF xfData = doc.NewXF(); //采用XF样式. 
                xfData.HorizontalAlignment = HorizontalAlignments.Centered;//HorizontalAlignments.Right... 
                xfData.VerticalAlignment = VerticalAlignments.Centered;
                xfData.UseBorder = false;
                xfData.LeftLineStyle = 1;
                xfData.LeftLineColor = Colors.Black;
                xfData.BottomLineStyle = 1;
                xfData.BottomLineColor = Colors.Black;
                xfData.Font.FontName = "宋体";
                xfData.Font.Height = 9 * 20;//9号字          
                xfData.UseProtection = false;
                xfData.TextWrapRight = true;//自动换行符
                //
                DataTable dt = ds.Tables[0];
                int columncount = dt.Columns.Count;

                //Excel数据输出Start,数据索引从1开始
                int i = 1;
                float percent = 0;
                // rcount includes the title row, so 130 records give rcount 131 and the data rows
                // are table indexes 1..130. With only the title row the loop below never runs.
                long rcount = dt.Rows.Count;
                //工作表索引
                int sheetIndex = 1;
                // Each sheet has the merged title in row 1, the headings in row 2 and data from
                // row 3. While 50,000 or more rows remain, each sheet takes 1000 rows; once fewer
                // remain, they all go on one final sheet.
                while (i < rcount) {
                    // rowIndex restarts at 1 on each sheet, so the first data row of every sheet
                    // lands in sheet row 3.
                    int rowIndex = 1;
                    // Sheets get a running number after the fixed name, starting at 1.
                    Worksheet sheet = doc.Workbook.Worksheets.Add("历史数据" + sheetIndex);
                    MergeArea mergeArea = new MergeArea(1, 1, 1, columncount);
                    sheet.AddMergeArea(mergeArea);//合并单元、将第1行 的1到columncount列单元格合并
                    Cells cells = sheet.Cells;
                    Cell cell = cells.Add(1, 1, "历史数据表", xfTitle);

                    for (int j = 0; j < columncount; j++) {
                        //设置显示列宽度
                        ColumnInfo ci = new ColumnInfo(doc, sheet);
                        ci.ColumnIndexStart = (ushort)j;
                        ci.ColumnIndexEnd = (ushort)j;
                        // Widths are in 1/256 of a character, so 4096 is 16 characters; font
                        // heights are in 1/20 point, so 12 * 20 is 12 pt.
                        ci.Width = 4096;
                        sheet.AddColumnInfo(ci);
                        //添加标题
                        cells.Add(2, j + 1, dt.Rows[0][j], xfData);
                    }

                    // Example with rcount 120001: i steps 1, 1001, ..., 70001, and each of those
                    // 71 sheets takes 1000 rows because at least 50000 remain. At i = 71001 only
                    // 49000 remain, so sheet 72 takes all of them, 120000 rows in total.
                    if (rcount - i < 50000) {
                        for (int j = i; j < rcount; j++) {
                            for (int k = 0; k < columncount; k++) {
                                cells.Add(rowIndex + 2, k + 1, dt.Rows[j][k], xfData);
                            }
                            i++;
                            rowIndex++;
                            // Progress counts the header row too: with rcount = 1001, after the
                            // 500th data row i = 501 and the status shows 50.05%.
                            percent = (float)(100 * i) / rcount;
                            // Each row waits for the UI thread to update the status text before
                            // the next row is written.
                            this.Invoke(new Action(() => {
                                execelStatus.Text = "正在导出数据，已导出[" + percent.ToString("0.00") + "%]...";
                            }));
                        }
                    }
                    else {
                        // p is the exclusive end of this sheet's 1000-row slice.
                        int p = i + 1000;
                        for (int j = i; j < p; j++) {
                            for (int k = 0; k < columncount; k++) {
                                cells.Add(rowIndex + 2, k + 1, dt.Rows[j][k], xfData);
                            }
                            i++;
                            rowIndex++;
                            percent = (float)(100 * i) / rcount;
                            this.Invoke(new Action(() => {
                                execelStatus.Text = "正在导出数据，已导出[" + percent.ToString("0.00") + "%]...";
                            }));
                        }
                    }
                    sheetIndex++;
                }
                // Any existing file of that name is deleted before saving, so the export
                // overwrites it.
                if (File.Exists(fileName)) {
                    File.Delete(fileName);
                }
                doc.Save(fileName);
            }
            catch (Exception ex) {
                // Any failure before Save, such as ds not yet filled, ends the export with only
                // this message, and no workbook is written.
                MessageBox.Show(ex.Message);
            }
        }
        #endregion

        private void GprsFrm_Load(object sender, EventArgs e) {
            // Scanning starts on Load and not in the constructor because addText and SetBtnEnable
            // call Invoke, which needs the form's window handle.
            AutoConnect();
        }
        /// <summary>
        /// 扫描串口设备
        /// </summary>
        public void AutoConnect() {
            addText("扫描设备中...");
            // The scan runs off the UI thread, so every change to the form goes through addText,
            // SetBtnEnable or Invoke.
            ThreadPool.QueueUserWorkItem(state => {
                string[] portNames = System.IO.Ports.SerialPort.GetPortNames();
                // Ports are tried in the order GetPortNames returns them, and scanning stops at
                // the first one that completes the handshake.
                foreach (string portName in portNames) {
                    if (HandShake(portName)) {
                        addText(String.Format("设备连接成功,端口:{0}", portName));
                        SetBtnEnable(true);
                        return;
                    }
                    else {
                        addText(String.Format("端口:{0}通讯失败", portName));
                    }
                }
                // This is reached only when no port completed the handshake, including when the
                // system lists no ports at all.
                addText("未找到设备!");
            });
        }
        /// <summary>
        /// 握手校验
        /// </summary>
        /// <returns></returns>
        public bool HandShake(string PortName) {
            // handshake_success is set only when AnalyzeBytes sees a header frame, so it is
            // cleared first to keep a result from an earlier port from counting.
            handshake_success = false;
            bool flag = myCom.Open(PortName);
            if (flag) {
                // The reply returned by Send is parsed only after the fixed wait below.
                byte[] bytes = myCom.Send(null, "Handshake");
                // Waits a fixed 1000 ms while pumping window messages, so the form stays
                // responsive when this runs on the UI thread from WndProc.
                HandShakeDelay(1000);
                if (bytes != null && bytes.Length > 0) {
                    try {
                        // When this runs from the scan thread, AnalyzeBytes moves itself to the UI
                        // thread. A header frame sets handshake_success and also rebuilds the
                        // table layout, channel models and count labels.
                        AnalyzeBytes(bytes);
                        if (handshake_success) {
                            this.Invoke(new Action(() => {
                            lb_port.Text = PortName;
                            }));
                        }
                        else {
                            // The port name is cleared on failure so a later removal notice for
                            // this port does not match myCom.PortName.
                            myCom.PortName = "";
                            myCom.Close();
                        }
                    } catch (Exception) {
                        myCom.Close();
                        return false;
                    }
                    return handshake_success;
                }
                else {
                    myCom.Close();
                    return false;
                }
            }
            // A port that cannot be opened is reported as failed without sending anything.
            return false;
        }
        private void bt_close_Click(object sender, EventArgs e) {
            Disconnect();
        }

        private void bt_clear_text_Click(object sender, EventArgs e) {
            // Only the status log is cleared; the connection and the data read so far are
            // untouched.
            rb_State.Clear();
        }

        private void bt_Read_Click(object sender, EventArgs e) {
            // Reading runs on a pool thread. Any exception ends the read, brings the Read button
            // back in front of Stop and logs the message.
            ThreadPool.QueueUserWorkItem((obj) => {
                try {
                    GetData();
                } catch (Exception ex) {
                    ReadFlag = false;
                    this.Invoke(new Action(() => {
                        bt_Read.BringToFront();
                    }));
                    addText("发生错误：" + ex.Message + " 请检查设备连接或重新连接设备");
                }
            });
        }
        /// <summary>
        /// 读取数据
        /// </summary>
        public void GetData() {
            //先获取数据记录，计算要分几批获取,每批获取60个
            long dataCount = long.Parse(lb_count.Text);
            // With no stored records nothing is read and the buttons are left unchanged.
            if (dataCount == 0) {
                MessageBox.Show("当前设备没有数据！");
                return;
            }
            // bt_Read and bt_stop sit at the same spot on the panel, and BringToFront picks which
            // one is visible and clickable.
            this.Invoke(new Action(() => {
                bt_stop.BringToFront();
            }));
            IsReading = true;
            if (!ReadFlag) {
                ReadFlag = true;
            }
            id = 1;//从第一条开始
            count = 0;//计数为0
            int allBuffer = 0;//总共返回数据
            // startIndex advances by this fixed step after every batch; only batchSize shrinks for
            // the last batch.
            int step = 60;
            // ds must already hold the table from a header frame. Clearing its rows drops any
            // earlier read before the title row is added again.
            DataTable dt = ds.Tables[0];
            // Row 0 of the table is always the header row of titles. ExportMyExcel writes it as
            // the column headings and starts data at row index 1.
            dt.Rows.Clear();//清空表
            DataRow dr = dt.NewRow();//添加表头
            dr["id"] = "编号";
            dr["time"] = "时间";
            for (int i = 1; i <= titleArr.Length; i++) {
                dr["channel" + i] = titleArr[i - 1];
            }
            dt.Rows.Add(dr);
            long tcount = 1;
            startIndex = 1;//索引从1开始
            batchSize = 0;//读取的长度
            int remainder = 0;//剩余条数
            // Batch plan: 130 records with step 60 give tcount = 3 with remainder = 10. The batches
            // are (startIndex = 1, batchSize = 60), (61, 60) and (121, 10). When dataCount divides
            // evenly, every batch is 60. With 60 or fewer records there is one batch of exactly dataCount.
            if (dataCount > step) {
                tcount = dataCount / step;
                remainder = (int)(dataCount % step);
                if (remainder > 0)
                    tcount++;
                batchSize = step;
            }
            else {
                tcount = 1;
                batchSize = (int)dataCount;
            }
            // The last batch clears ReadFlag, so a complete read goes through the for loop once
            // and the while loop then ends.
            while (ReadFlag) {
                for (int i = 0; i < tcount; i++) {
                    if (!ReadFlag) {
                        addText("数据读取已停止!");
                        return;
                    }
                    // count counts unanswered sends for this batch. AnalyzeBytes sets it back to 0
                    // only when a CRC frame holds exactly batchSize records. A short or bad reply
                    // therefore resends the same startIndex and batchSize, and ten misses in a row
                    // abort the whole read.
                    for (int request = 0; request < 10; request++) {
                        // There is no pause between attempts. A retry is sent as soon as the
                        // previous reply has been handled, because AnalyzeBytes blocks until the
                        // UI thread has parsed it.
                        count++;//命令已发出，等待返回数据
                        byte[] rbytes = send_bytes_by_read(startIndex, batchSize);//读取数据
                        if (rbytes != null && rbytes.Length > 0) {
                            try {
                                AnalyzeBytes(rbytes);
                            } catch (Exception) {
                            }
                        }
                        if (count == 0) {
                            break;
                        }
                        if (count == 10) {
                            MessageBox.Show("数据传输失败，请检查设备连接！");
                            this.Invoke(new Action(() => {
                                bt_Read.BringToFront();
                            }));
                            ReadFlag = false;
                            return;//跳出数据读取流程
                        }
                    }
                    // This adds the requested batchSize and not the count of rows received. The
                    // two are equal here because AnalyzeBytes accepts only a full batch.
                    allBuffer += batchSize;
                    SetProgressBarValue(allBuffer);
                    startIndex += step;
                    // The last batch shrinks to the remainder only here, one iteration before it.
                    // When tcount is 1 this never matches, because batchSize was already set to
                    // dataCount.
                    if (i == (tcount - 2)) {
                        if (remainder > 0) {
                            batchSize = remainder;
                        }
                    }
                    if (i == (tcount - 1)) {
                        //完成
                        ReadFlag = false;
                        addText("已成功读取数据，共" + allBuffer + "条");
                    }
                }
            }
            // This is reached after a complete read, when the Read button comes back to the front.
            this.Invoke(new Action(() => {
                bt_Read.BringToFront();
            }));
            IsReading = false;
        }
        /// <summary>
        /// 获取数据（发送读取指令）
        /// </summary>
        /// <param name="i">起始索引</param>
        /// <param name="step">每次读取个数</param>
        public byte[] send_bytes_by_read(long i, int step) {
            // The 9-byte read command is 0x67, then the start index big-endian in four bytes, then
            // the record count. Only the low byte of step is sent, so one request asks for at most
            // 255 records; GetData never asks for more than 60. For example, i = 61 and step = 60
            // give 67 00 00 00 3D 00 00 00 3C.
            byte[] command = new byte[9] {
                0x67,//读取命令
                (byte)((i >> 24)),//索引的4个字节
                (byte)(((i << 8) >> 24)),
                (byte)(((i << 16) >> 24)),
                (byte)(((i << 24) >> 24)),
                0x00,//每次读取的4个字节
                0x00,
                0x00,
                (byte)step
            };
            // DATALOGNArr comes from the last header frame, so a handshake has to come before any
            // read request.
            int channelBytes = DATALOGNArr.Sum();
            // Expected reply length is one 4-byte timestamp plus every channel's DATALOGN bytes
            // per record, plus 4 trailing bytes. With DATALOGN values summing to 6 and step 60
            // that is (4 + 6) * 60 + 4 = 604 bytes.
            int len = (4 + channelBytes) * step + 4;//计算数据指令返回的长度
            return myCom.Send(command, null, len);
        }
        /// <summary>
        /// 解析数据
        /// </summary>
        /// <param name="bytes"></param>
        public void AnalyzeBytes(byte[] bytes) {
            // Replies shorter than 6 bytes are ignored.
            if (bytes.Length < 6)
                return;
            // Parsing runs on the UI thread because it replaces ds and writes labels; background
            // callers block until it finishes.
            if (this.InvokeRequired) {
                // Invoke blocks, so when this call returns on a pool thread the frame's effects on
                // count, ds, labels and handshake_success are already in place.
                this.Invoke(new Action<byte[]>(AnalyzeBytes), new object[] { bytes });
            }
            else {
                try {
                    // DataItem classifies the frame with IsH, IsE and IsCRC, tested in that order;
                    // a frame that matches none of them changes nothing.
                    DataItem dataitem = new DataItem(bytes);
                    // A header frame rebuilds ds, chnlist, titleArr and DATALOGNArr from the
                    // device's channel list. Any rows already read are discarded, so a handshake
                    // must come before GetData and must not arrive during it.
                    if (dataitem.IsH()) {
                        ds = new DataSet();
                        chnlist.Clear();//清空
                        // The header's record count sets the progress maximum and, through
                        // lb_count, how many records GetData will request.
                        int records = (int)dataitem.GetRecords();
                        SetProgressBarMax(records);
                        String[] AGS = dataitem.GetAG();
                        chc = AGS.Length;
                        titleArr = new string[chc];
                        DATALOGNArr = new int[chc];
                        //构建动态表格
                        DataTable dt = new DataTable("Table");
                        dt.Columns.Add(new DataColumn("id", typeof(string)));
                        dt.Columns.Add(new DataColumn("time", typeof(string)));
                        for (int i = 0; i < chc; i++) {
                            dt.Columns.Add(new DataColumn("channel" + (i + 1), typeof(string)));
                            //AGS[i] ==> "sn,g"
                            //ags[0] 通道编号
                            //ags[1] 对应的段落名
                            string[] ags = AGS[i].Split(',');
                            // An entry without a comma throws here. The catch below logs it, and
                            // handshake_success stays false.
                            string sn = ags[0];
                            string g = ags[1];

                            Model m = new Model();
                            m.Name = OperateIniFile.ReadIniData(g, "NAME", "", INIPath);
                            m.AD = OperateIniFile.ReadIniData(g, "AD", "", INIPath);
                            m.Unit = OperateIniFile.ReadIniData(g, "DANWEI", "", INIPath);
                            m.JZNUM = OperateIniFile.ReadIniData(g, "JZNUM", "", INIPath);
                            m.DATALOGN = OperateIniFile.ReadIniData(g, "DATALOGN", "", INIPath);
                            m.G = g;
                            m.SN = sn;
                            // An empty DATALOGN counts as 0 bytes for that channel, in both the
                            // expected reply length and GetDataList.
                            DATALOGNArr[i] = m.DATALOGN.Equals("") ? 0 : int.Parse(m.DATALOGN);
                            chnlist.Add(m);
                            //读取相应段落信息,SN为0时不显示编号
                            if (m.Unit.Equals(""))
                                titleArr[i] = m.SN.Equals("0") ? m.Name : (m.Name + m.SN);
                            else
                                titleArr[i] = m.SN.Equals("0") ? (m.Name + "(" + m.Unit + ")") : (m.Name + m.SN + "(" + m.Unit + ")");
                        }
                        ds.Tables.Add(dt);
                        lb_count.Text = records.ToString();//数据个数
                        lb_sensor_count.Text = dataitem.SCount.ToString();
                        handshake_success = true;
                    }
                    else if (dataitem.IsE()) {
                        IsErase = true;
                    }
                    else if (dataitem.IsCRC()) {
                        //n指命令获取的数据条数
                        List<string[]> datalist = dataitem.GetDataList(chc, DATALOGNArr);
                        // A reply whose record count differs from the request is logged and
                        // dropped without touching count or id. The caller then treats it as a
                        // failed attempt and retries the batch. Log arguments: {0} records
                        // received, {1} next id, {2} startIndex, {3} requested batchSize.
                        if (datalist.Count != batchSize) {
                            //在此记录数据log，方便分析
                            string logError = "本次获取共{0}条;ID从:{1}开始;命令获取条数{3},从:{2}开始;\n";
                            Logger.SaveInfoLog(string.Format(logError, datalist.Count, id, startIndex, batchSize));
                            return;
                        }
                        count = 0;//读取完成
                        foreach (string[] arr in datalist) {
                            DataTable dt = ds.Tables[0];
                            DataRow dr1 = dt.NewRow();
                            // id keeps counting across batches and is reset to 1 only at the start
                            // of GetData, so exported numbering is continuous.
                            dr1["id"] = id;
                            dr1["time"] = arr[0];
                            //转换为工程量用于表格显示
                            for (int i = 1; i <= chc; i++) {
                                // Any JZNUM other than "0" sends the formula result through the
                                // calibration lookup. The lookup yields an empty cell when no J
                                // key matches, so uncalibrated values are not passed through.
                                if (!chnlist[i - 1].JZNUM.Equals("0")) {
                                    string jzdata = GetJZData(arr[i], chnlist[i - 1].AD);
                                    //查询数据是否是有校正值
                                    dr1["channel" + i] = GetJZVal(jzdata, chnlist[i - 1].G, int.Parse(chnlist[i - 1].JZNUM));
                                }
                                else {
                                    dr1["channel" + i] = GetJZData(arr[i], chnlist[i - 1].AD);
                                }
                            }
                            id++;
                            dt.Rows.Add(dr1);
                        }
                    }
                } catch (Exception ex) {
                    addText("发生错误：" + ex.Message + " 请检查设备连接或重新连接设备");
                }
            }
        }
        /// <summary>
        /// 延迟函数
        /// </summary>
        public static void Delay(int milliSecond) {
            // Spins without sleeping and calls Application.DoEvents on every pass, for at most
            // milliSecond.
            int start = Environment.TickCount;
            while (Math.Abs(Environment.TickCount - start) < milliSecond) {
                Application.DoEvents();
                // Returns early as soon as a processed reply resets count to 0.
                if (count == 0) {
                    break;
                }
            }
        }
        /// <summary>
        /// 握手延迟
        /// </summary>
        /// <param name="milliSecond"></param>
        public static void HandShakeDelay(int milliSecond) {
            // This is the same spin as Delay but without the early exit, so it always waits the
            // full time even after the reply has arrived.
            int start = Environment.TickCount;
            while (Math.Abs(Environment.TickCount - start) < milliSecond) {
                Application.DoEvents();
            }
        }

        private void rb_State_TextChanged(object sender, EventArgs e) {
            rb_State.SelectionStart = rb_State.Text.Length;
            this.rb_State.ScrollToCaret();//始终滚动到最后一行
        }

        private void bt_stop_Click(object sender, EventArgs e) {
            // Stopping only clears ReadFlag. GetData notices it before its next batch, so the
            // request already in flight still finishes and its rows are kept.
            if (MessageBox.Show("确定要停止读取数据吗?", "警告", MessageBoxButtons.YesNo) == DialogResult.Yes) {
                ReadFlag = false;
                bt_Read.BringToFront();
            }
        }

        private void bt_export_Click(object sender, EventArgs e) {
            // Export is refused while the label shows no records, which is also the state after
            // Disconnect or a successful erase.
            long dataCount = long.Parse(lb_count.Text);
            if (dataCount == 0) {
                MessageBox.Show("当前无可导出数据！");
                return;
            }
            SaveFileDialog saveFileDialog1 = new SaveFileDialog();
            saveFileDialog1.Filter = "*.xls|*.*";
            saveFileDialog1.FilterIndex = 1;
            saveFileDialog1.RestoreDirectory = true;
            if (saveFileDialog1.ShowDialog() == DialogResult.OK) {
                ThreadPool.QueueUserWorkItem((obj) => {
                    // ".xls" is always appended to the chosen name. Export runs on a pool thread,
                    // and ExportMyExcel marshals its status updates back to the form.
                    ExportMyExcel(saveFileDialog1.FileName + ".xls");
                });
            }
        }
        #region 界面切换
        private void lb_device_Click(object sender, EventArgs e) {
            // The device panel and the promotion panel cover the same area. BringToFront chooses
            // which one shows, and the two menu icons swap images to mark the active one.
            pl_device_info.BringToFront();
            this.pb_device.Image = Resources.SystemSetting_On;
            this.pb_ad.Image = Resources.广告未选中;
        }

        private void pb_ad_Click(object sender, EventArgs e) {
            pl_ad.BringToFront();
            this.pb_device.Image = Resources.SystemSetting_Off;
            this.pb_ad.Image = Resources.广告选中;
        }
        #endregion


        private void bt_clear_Click(object sender, EventArgs e) {
            try {
                // Erase runs on the UI thread, so the window waits until Send returns.
                if (!myCom.IsOpen) {
                    MessageBox.Show("未连接设备，操作失败!");
                    return;
                }
                DialogResult answer = MessageBox.Show("确定擦除设备的数据吗?", "警告", MessageBoxButtons.OKCancel, MessageBoxIcon.Question);
                if (answer == DialogResult.OK) {
                    // IsErase is cleared before sending, so only an erase acknowledgement in this
                    // reply reports success.
                    IsErase = false;
                    byte[] bytes = myCom.Send(null, "Erasechip");
                    if (bytes != null && bytes.Length > 0) {
                        AnalyzeBytes(bytes);
                    }
                    if (IsErase) {
                        // Setting the record count to 0 makes both Read and Export refuse until
                        // the next handshake.
                        lb_count.Text = "0";
                        MessageBox.Show("数据擦除成功！");
                    }
                    else {
                        MessageBox.Show("数据擦除失败！");
                    }
                }
            } catch (Exception ex) {
                addText("发生错误：" + ex.Message + " 请检查设备连接或重新连接设备");
            }
        }

        private void bt_scan_Click(object sender, EventArgs e) {
            // Rescanning would close the port, so it is refused while a read loop is running.
            if (ReadFlag) {
                MessageBox.Show("数据正在读取，禁止断开连接");
            }
            else {
                // An open port is closed first, and AutoConnect then tries every listed port
                // again, including the one just closed.
                if (myCom.IsOpen) {
                    Disconnect();
                }
                AutoConnect();
            }
        }

        public void Disconnect() {
            // All teardown runs on the UI thread. The labels and progress bar are reset and the
            // action buttons disabled, so Read and Export are unavailable until the next
            // handshake.
            this.Invoke(new Action(() => {
                myCom.Close();
                //手动关闭串口时清空串口信息
                myCom.PortName = "";
                lb_port.Text = "无";
                lb_count.Text = "0";
                lb_sensor_count.Text = "0";
                execelStatus.Text = "未导出";
                SetProgressBarMax(0);
                SetBtnEnable(false);
            }));
        }
        /// <summary>
        /// 设置按钮状态
        /// </summary>
        public void SetBtnEnable(bool Enable) {
            // Read, Erase, Export, Stop and Disconnect are always enabled or disabled together.
            this.Invoke(new Action(() => {
                this.bt_Read.Enabled = Enable;
                this.bt_clear.Enabled = Enable;
                this.bt_export.Enabled = Enable;
                this.bt_stop.Enabled = Enable;
                this.bt_close.Enabled = Enable;
            }));
        }
        #region 线程安全打印数据和状态
        /// <summary>
        /// 线程安全打印数据
        /// </summary>
        /// <param name="text"></param>
        public void addText(string text) {
            // Invoke blocks the caller until the text is appended, so log lines appear in call
            // order; each message ends with a bare carriage return.
            this.Invoke(new Action(() => {
                rb_State.AppendText(text);
                rb_State.AppendText("\r");
            }));
        }

        public void SetProgressBarMax(int max) {
            this.Invoke(new Action(() => {
                // Setting Maximum to 0, as Disconnect does, is handled because SetProgressBarValue
                // divides by Maximum only for a positive value.
                Maximum = max;
                SetProgressBarValue(0);
            }));
        }

        public void SetProgressBarValue(int value) {
            this.Invoke(new Action(() => {
                // The bar's previous bitmap is disposed once it has been replaced.
                Image old = progressBar1.BackgroundImage;
                if (value > 0) {
                    // Bar width is proportional: value 60 of Maximum 130 on a 215-pixel bar gives
                    // 60 * 215 / 130 = 99 pixels. Any positive value draws at least 1 pixel.
                    int p = value * progressBar1.Width / Maximum;
                    if (p == 0) {
                        p = 1;
                    }
                    Bitmap bitmap = new Bitmap(p, progressBar1.Height);
                    using (Graphics g = Graphics.FromImage(bitmap)) {
                        using (Brush brush = new SolidBrush(Color.ForestGreen)) {
                            g.FillRectangle(brush, 0, 0, p, progressBar1.Height);
                            g.DrawImage(bitmap, 0, 0);
                            progressBar1.BackgroundImage = bitmap;
                        }
                    }
                }
                else {
                    // A 1x1 image stands for an empty bar.
                    Bitmap bitmap = new Bitmap(1, 1);
                    progressBar1.BackgroundImage = bitmap;
                }
                if (old != null) {
                    old.Dispose();
                }
                // The caption shows value over Maximum, for example 60/130.
                lbl_Process.Text = String.Format("{0}/{1}", value, Maximum);
            }));
        }

        public void SetDefaultLabelVisible(bool isVisible) {
            // This marshals only when called off the UI thread, as happens when InitAd runs on the
            // refresh thread.
            if (this.InvokeRequired) {
                this.Invoke(new Action(() => {
                    lbl_Default.Visible = isVisible;
                }));
            }
            else {
                lbl_Default.Visible = isVisible;
            }
        }
        #endregion


        #region 产品广告展示
        /// <summary>
        /// Checks connectivity with a ping, looks up the machine's public IP and city, and then
        /// asks the promotions service for this device's content, passing those values as query
        /// parameters.
        /// </summary>
        public bool GetSellerInfo(String DeviceID) {
            try {
                // A failed ping or any exception returns false, leaving whatever promotions were
                // loaded from the cache on screen.
                if (Ping()) {
                    ipInfo AdverResult = GetIPInfo();
                    string Url = String.Format("http://ads.example:5116/api/DeviceInfo/ShowDevice?DeviceID={0}&IP={1}&City={2}", DeviceID, AdverResult.cip, AdverResult.cname);//拿某IP某城市数据
                    String json = HttpGet(Url);
                    // A reply of "null" deserializes to null, which InitAd ignores. The text is
                    // still cached, and GetSellerInfoByLocal skips it on the next start.
                    SellerInfo Result = JsonConvert.DeserializeObject<SellerInfo>(json);

                    // The raw JSON reply is cached in the file at SellerCachePath and shown on the
                    // next start before the network is tried.
                    using (StreamWriter sw = new StreamWriter(SellerCachePath, false)) {
                        sw.Write(json);
                    }
                    InitAd(Result);
                    return true;
                }
                return false;
            } catch (Exception) {
                return false;
            }
        }
        #endregion

        /// <summary>
        /// This runs from the constructor on the UI thread, so cached promotions are in place
        /// before the window is first shown.
        /// </summary>
        public void GetSellerInfoByLocal() {
            if (File.Exists(SellerCachePath)) {
                using (StreamReader sr = new StreamReader(SellerCachePath)) {
                    String readStr = sr.ReadToEnd();
                    // Blank content or the literal text "null" in the cache is skipped.
                    if (!String.IsNullOrWhiteSpace(readStr) && readStr != "null") {
                        SellerInfo Result = JsonConvert.DeserializeObject<SellerInfo>(readStr);
                        InitAd(Result);
                    }
                }
            }
            // After the cached promotions are shown, a fresh copy is fetched on a pool thread.
            ThreadPool.QueueUserWorkItem((obj) => {
                GetSellerInfo("YOUR_DEVICE_ID");
            });
        }

        public void InitAd(SellerInfo Result) {
            // A null result, a missing image or an empty product list leaves the current title
            // image and product controls in place.
            if (Result != null) {
                if (Result.FileStream != null && Result.FileStream.Length > 0) {
                    // The MemoryStream is not disposed, because an Image created from a stream
                    // needs that stream for as long as the image lives.
                    Image title = System.Drawing.Image.FromStream(new MemoryStream(Result.FileStream));
                    if (this.InvokeRequired) {
                        this.Invoke(new Action(() => {
                            pb_title.Image = title;
                        }));
                    }
                    else {
                        pb_title.Image = title;
                    }
                }

                if (Result.Products != null && Result.Products.Count > 0) {
                    // InitAd is called from both the UI thread and pool threads, so panel changes
                    // are marshalled only when needed.
                    if (this.InvokeRequired) {
                        this.Invoke(new Action(() => {
                            pl_ad.Controls.Clear();
                        }));
                    }
                    else {
                        pl_ad.Controls.Clear();
                    }
                    foreach (ProductResult Product in Result.Products) {
                        // Each product control is built on the calling thread and then added to
                        // the panel on the UI thread.
                        uc_Productinfo u = new uc_Productinfo();
                        u.Dock = DockStyle.Top;
                        u.SetIntroduce("产品名称：" + Product.ProductName + "\n产品介绍：" + Product.Introduce);
                        u.SetLink(Product.Linkage);
                        if (Product.FileStream != null && Product.FileStream.Length > 0) {
                            u.SetPicture(System.Drawing.Image.FromStream(new MemoryStream(Product.FileStream)));
                        }
                        if (this.InvokeRequired) {
                            this.Invoke(new Action(() => {
                                pl_ad.Controls.Add(u);
                            }));
                        }
                        else {
                            pl_ad.Controls.Add(u);
                        }
                    }
                    // The placeholder label is hidden once at least one product has been added.
                    SetDefaultLabelVisible(false);
                }
            }
        }

        public string HttpGet(string Url) {
            // This is a plain GET whose reply body is read as UTF-8.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(Url);
            request.Method = "GET";
            request.ContentType = "text/html;charset=UTF-8";
            using (HttpWebResponse response = (HttpWebResponse)request.GetResponse()) {
                Stream responseStream = response.GetResponseStream();
                using (StreamReader reader = new StreamReader(responseStream, Encoding.GetEncoding("utf-8"))) {
                    string result = reader.ReadToEnd();
                    reader.Close();
                    responseStream.Close();
                    return result;
                }
            }
        }

        private ipInfo GetIPInfo() {
            string json = HttpGet("http://pv.sohu.com/cityjson?ie=utf-8");
            // Drops a fixed 19-character prefix and the final character from the response so that
            // only the JSON object is deserialized.
            json = json.Remove(0, 19);
            json = json.Remove(json.Length - 1, 1);
            // Only cip and cname are used, as the IP and City query values in GetSellerInfo.
            return JsonConvert.DeserializeObject<ipInfo>(json);
        }

        public bool Ping() {
            try {
                System.Net.NetworkInformation.Ping ping = new System.Net.NetworkInformation.Ping();
                // The 120 ms timeout keeps the check short. Any non-success status or exception
                // counts as offline.
                System.Net.NetworkInformation.PingReply reply = ping.Send("www.baidu.com", 120);
                if (reply.Status == System.Net.NetworkInformation.IPStatus.Success) {
                    return true;
                }
                return false;
            } catch (Exception) {
                return false;
            }
        }

        /// <summary>
        /// This is the shape of the location lookup's JSON after the surrounding text is stripped.
        /// </summary>
        class ipInfo {
            public string cip { get; set; }
            public string cid { get; set; }
            public string cname { get; set; }
        }

        #region Windows 窗体设计器生成的代码
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.StatusStrip statusStrip1;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel1;
        private System.Windows.Forms.ToolStripStatusLabel execelStatus;
        private System.Windows.Forms.ToolStripStatusLabel promptLab;
        private System.Windows.Forms.PictureBox pb_device;
        private System.Windows.Forms.Panel pl_menu;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Label lb_device;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel pl_device_info;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Label lb_ad;
        private System.Windows.Forms.PictureBox pb_ad;
        private System.Windows.Forms.Panel pl_ad;
        private System.Windows.Forms.Panel panel6;
        private System.Windows.Forms.Panel panel7;
        private System.Windows.Forms.Panel panel8;
        private System.Windows.Forms.Panel panel9;
        private System.Windows.Forms.Button bt_scan;
        private System.Windows.Forms.Button bt_clear_text;
        private System.Windows.Forms.RichTextBox rb_State;
        private System.Windows.Forms.Panel progressBar1;
        private System.Windows.Forms.Label lbl_Process;
        private System.Windows.Forms.Panel panel10;
        private System.Windows.Forms.Panel panel11;
        private System.Windows.Forms.Button bt_clear;
        private System.Windows.Forms.Button bt_export;
        private System.Windows.Forms.Panel panel14;
        private System.Windows.Forms.Panel panel13;
        private System.Windows.Forms.Panel panel12;
        private System.Windows.Forms.Label lb_sensor_count;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label lb_count;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label lb_port;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Button bt_stop;
        private System.Windows.Forms.Button bt_Read;
        private System.Windows.Forms.PictureBox pb_title;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Label lbl_Default;
        private System.Windows.Forms.Button bt_close;
        private System.Windows.Forms.Label label1;

        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The device panel and the promotion panel share one location and size, and bt_Read and
        /// bt_stop share one spot. progressBar1 is a plain panel whose background
        /// SetProgressBarValue draws, with lbl_Process laid over it.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GprsFrm));
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.toolStripStatusLabel1 = new System.Windows.Forms.ToolStripStatusLabel();
            this.execelStatus = new System.Windows.Forms.ToolStripStatusLabel();
            this.promptLab = new System.Windows.Forms.ToolStripStatusLabel();
            this.pl_menu = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.pl_device_info = new System.Windows.Forms.Panel();
            this.label1 = new System.Windows.Forms.Label();
            this.bt_close = new System.Windows.Forms.Button();
            this.bt_Read = new System.Windows.Forms.Button();
            this.bt_stop = new System.Windows.Forms.Button();
            this.bt_clear = new System.Windows.Forms.Button();
            this.bt_export = new System.Windows.Forms.Button();
            this.panel14 = new System.Windows.Forms.Panel();
            this.panel13 = new System.Windows.Forms.Panel();
            this.panel12 = new System.Windows.Forms.Panel();
            this.lb_sensor_count = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.lb_count = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.lb_port = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.pl_ad = new System.Windows.Forms.Panel();
            this.lbl_Default = new System.Windows.Forms.Label();
            this.progressBar1 = new System.Windows.Forms.Panel();
            this.lbl_Process = new System.Windows.Forms.Label();
            this.panel11 = new System.Windows.Forms.Panel();
            this.panel10 = new System.Windows.Forms.Panel();
            this.panel9 = new System.Windows.Forms.Panel();
            this.panel8 = new System.Windows.Forms.Panel();
            this.panel7 = new System.Windows.Forms.Panel();
            this.panel6 = new System.Windows.Forms.Panel();
            this.panel5 = new System.Windows.Forms.Panel();
            this.bt_scan = new System.Windows.Forms.Button();
            this.bt_clear_text = new System.Windows.Forms.Button();
            this.rb_State = new System.Windows.Forms.RichTextBox();
            this.pb_title = new System.Windows.Forms.PictureBox();
            this.panel4 = new System.Windows.Forms.Panel();
            this.lb_ad = new System.Windows.Forms.Label();
            this.pb_ad = new System.Windows.Forms.PictureBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.lb_device = new System.Windows.Forms.Label();
            this.pb_device = new System.Windows.Forms.PictureBox();
            this.statusStrip1.SuspendLayout();
            this.pl_menu.SuspendLayout();
            this.panel3.SuspendLayout();
            this.pl_device_info.SuspendLayout();
            this.pl_ad.SuspendLayout();
            this.progressBar1.SuspendLayout();
            this.panel5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pb_title)).BeginInit();
            this.panel4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pb_ad)).BeginInit();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pb_device)).BeginInit();
            this.SuspendLayout();
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripStatusLabel1,
            this.execelStatus,
            this.promptLab});
            this.statusStrip1.Location = new System.Drawing.Point(0, 693);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.Size = new System.Drawing.Size(1198, 22);
            this.statusStrip1.TabIndex = 16;
            this.statusStrip1.Text = "statusStrip1";
            // 
            // toolStripStatusLabel1
            // 
            this.toolStripStatusLabel1.Name = "toolStripStatusLabel1";
            this.toolStripStatusLabel1.Size = new System.Drawing.Size(0, 17);
            // 
            // execelStatus
            // 
            this.execelStatus.Margin = new System.Windows.Forms.Padding(8, 3, 0, 2);
            this.execelStatus.Name = "execelStatus";
            this.execelStatus.Size = new System.Drawing.Size(104, 17);
            this.execelStatus.Text = "导出状态：未导出";
            // 
            // promptLab
            // 
            this.promptLab.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.promptLab.Margin = new System.Windows.Forms.Padding(350, 3, 0, 2);
            this.promptLab.Name = "promptLab";
            this.promptLab.Size = new System.Drawing.Size(0, 17);
            // 
            // pl_menu
            // 
            this.pl_menu.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)));
            this.pl_menu.BackColor = System.Drawing.SystemColors.Control;
            this.pl_menu.Controls.Add(this.panel4);
            this.pl_menu.Controls.Add(this.panel2);
            this.pl_menu.Location = new System.Drawing.Point(8, 132);
            this.pl_menu.Name = "pl_menu";
            this.pl_menu.Size = new System.Drawing.Size(175, 553);
            this.pl_menu.TabIndex = 29;
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.pb_title);
            this.panel3.Controls.Add(this.panel1);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel3.Location = new System.Drawing.Point(0, 0);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(1198, 126);
            this.panel3.TabIndex = 30;
            // 
            // panel1
            // 
            this.panel1.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(40, 126);
            this.panel1.TabIndex = 0;
            // 
            // pl_device_info
            // 
            this.pl_device_info.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.pl_device_info.BackColor = System.Drawing.SystemColors.Control;
            this.pl_device_info.Controls.Add(this.label1);
            this.pl_device_info.Controls.Add(this.bt_close);
            this.pl_device_info.Controls.Add(this.bt_Read);
            this.pl_device_info.Controls.Add(this.bt_stop);
            this.pl_device_info.Controls.Add(this.bt_clear);
            this.pl_device_info.Controls.Add(this.bt_export);
            this.pl_device_info.Controls.Add(this.panel14);
            this.pl_device_info.Controls.Add(this.panel13);
            this.pl_device_info.Controls.Add(this.panel12);
            this.pl_device_info.Controls.Add(this.lb_sensor_count);
            this.pl_device_info.Controls.Add(this.label11);
            this.pl_device_info.Controls.Add(this.lb_count);
            this.pl_device_info.Controls.Add(this.label9);
            this.pl_device_info.Controls.Add(this.lb_port);
            this.pl_device_info.Controls.Add(this.label6);
            this.pl_device_info.Location = new System.Drawing.Point(189, 132);
            this.pl_device_info.Name = "pl_device_info";
            this.pl_device_info.Size = new System.Drawing.Size(779, 553);
            this.pl_device_info.TabIndex = 31;
            // 
            // label1
            // 
            this.label1.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("微软雅黑", 14F);
            this.label1.ForeColor = System.Drawing.Color.Red;
            this.label1.Location = new System.Drawing.Point(254, 26);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(354, 25);
            this.label1.TabIndex = 16;
            this.label1.Text = "注意：拔出设备之前，请单击断开连接！";
            // 
            // bt_close
            // 
            this.bt_close.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.bt_close.Enabled = false;
            this.bt_close.Font = new System.Drawing.Font("微软雅黑", 18F, System.Drawing.FontStyle.Bold);
            this.bt_close.Location = new System.Drawing.Point(523, 97);
            this.bt_close.Name = "bt_close";
            this.bt_close.Size = new System.Drawing.Size(159, 74);
            this.bt_close.TabIndex = 15;
            this.bt_close.Text = "断开连接";
            this.bt_close.UseVisualStyleBackColor = true;
            this.bt_close.Click += new System.EventHandler(this.bt_close_Click);
            // 
            // bt_Read
            // 
            this.bt_Read.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.bt_Read.Enabled = false;
            this.bt_Read.Font = new System.Drawing.Font("微软雅黑", 18F, System.Drawing.FontStyle.Bold);
            this.bt_Read.Location = new System.Drawing.Point(523, 207);
            this.bt_Read.Name = "bt_Read";
            this.bt_Read.Size = new System.Drawing.Size(159, 74);
            this.bt_Read.TabIndex = 14;
            this.bt_Read.Text = "读取数据";
            this.bt_Read.UseVisualStyleBackColor = true;
            this.bt_Read.Click += new System.EventHandler(this.bt_Read_Click);
            // 
            // bt_stop
            // 
            this.bt_stop.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.bt_stop.Enabled = false;
            this.bt_stop.Font = new System.Drawing.Font("微软雅黑", 18F, System.Drawing.FontStyle.Bold);
            this.bt_stop.Location = new System.Drawing.Point(523, 207);
            this.bt_stop.Name = "bt_stop";
            this.bt_stop.Size = new System.Drawing.Size(159, 74);
            this.bt_stop.TabIndex = 13;
            this.bt_stop.Text = "停止读取";
            this.bt_stop.UseVisualStyleBackColor = true;
            this.bt_stop.Click += new System.EventHandler(this.bt_stop_Click);
            // 
            // bt_clear
            // 
            this.bt_clear.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.bt_clear.Enabled = false;
            this.bt_clear.Font = new System.Drawing.Font("微软雅黑", 18F, System.Drawing.FontStyle.Bold);
            this.bt_clear.Location = new System.Drawing.Point(523, 421);
            this.bt_clear.Name = "bt_clear";
            this.bt_clear.Size = new System.Drawing.Size(159, 74);
            this.bt_clear.TabIndex = 12;
            this.bt_clear.Text = "擦除数据";
            this.bt_clear.UseVisualStyleBackColor = true;
            this.bt_clear.Click += new System.EventHandler(this.bt_clear_Click);
            // 
            // bt_export
            // 
            this.bt_export.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.bt_export.Enabled = false;
            this.bt_export.Font = new System.Drawing.Font("微软雅黑", 18F, System.Drawing.FontStyle.Bold);
            this.bt_export.Location = new System.Drawing.Point(523, 316);
            this.bt_export.Name = "bt_export";
            this.bt_export.Size = new System.Drawing.Size(159, 74);
            this.bt_export.TabIndex = 11;
            this.bt_export.Text = "导出Excel";
            this.bt_export.UseVisualStyleBackColor = true;
            this.bt_export.Click += new System.EventHandler(this.bt_export_Click);
            // 
            // panel14
            // 
            this.panel14.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.panel14.BackColor = System.Drawing.Color.Silver;
            this.panel14.Location = new System.Drawing.Point(74, 352);
            this.panel14.Name = "panel14";
            this.panel14.Size = new System.Drawing.Size(250, 2);
            this.panel14.TabIndex = 10;
            // 
            // panel13
            // 
            this.panel13.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.panel13.BackColor = System.Drawing.Color.Silver;
            this.panel13.Location = new System.Drawing.Point(74, 225);
            this.panel13.Name = "panel13";
            this.panel13.Size = new System.Drawing.Size(250, 2);
            this.panel13.TabIndex = 9;
            // 
            // panel12
            // 
            this.panel12.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.panel12.BackColor = System.Drawing.Color.Silver;
            this.panel12.Location = new System.Drawing.Point(413, 121);
            this.panel12.Name = "panel12";
            this.panel12.Size = new System.Drawing.Size(2, 346);
            this.panel12.TabIndex = 8;
            // 
            // lb_sensor_count
            // 
            this.lb_sensor_count.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.lb_sensor_count.AutoSize = true;
            this.lb_sensor_count.Font = new System.Drawing.Font("微软雅黑", 20F);
            this.lb_sensor_count.Location = new System.Drawing.Point(243, 404);
            this.lb_sensor_count.Name = "lb_sensor_count";
            this.lb_sensor_count.Size = new System.Drawing.Size(31, 35);
            this.lb_sensor_count.TabIndex = 5;
            this.lb_sensor_count.Text = "0";
            // 
            // label11
            // 
            this.label11.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.label11.AutoSize = true;
            this.label11.Font = new System.Drawing.Font("微软雅黑", 20F);
            this.label11.Location = new System.Drawing.Point(113, 404);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(130, 35);
            this.label11.TabIndex = 4;
            this.label11.Text = "传感器数:";
            // 
            // lb_count
            // 
            this.lb_count.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.lb_count.AutoSize = true;
            this.lb_count.Font = new System.Drawing.Font("微软雅黑", 20F);
            this.lb_count.Location = new System.Drawing.Point(243, 277);
            this.lb_count.Name = "lb_count";
            this.lb_count.Size = new System.Drawing.Size(31, 35);
            this.lb_count.TabIndex = 3;
            this.lb_count.Text = "0";
            // 
            // label9
            // 
            this.label9.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.label9.AutoSize = true;
            this.label9.Font = new System.Drawing.Font("微软雅黑", 20F);
            this.label9.Location = new System.Drawing.Point(113, 277);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(130, 35);
            this.label9.TabIndex = 2;
            this.label9.Text = "数据条数:";
            // 
            // lb_port
            // 
            this.lb_port.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.lb_port.AutoSize = true;
            this.lb_port.Font = new System.Drawing.Font("微软雅黑", 20F);
            this.lb_port.Location = new System.Drawing.Point(243, 150);
            this.lb_port.Name = "lb_port";
            this.lb_port.Size = new System.Drawing.Size(42, 35);
            this.lb_port.TabIndex = 1;
            this.lb_port.Text = "无";
            // 
            // label6
            // 
            this.label6.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.label6.AutoSize = true;
            this.label6.Font = new System.Drawing.Font("微软雅黑", 20F);
            this.label6.Location = new System.Drawing.Point(113, 150);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(130, 35);
            this.label6.TabIndex = 0;
            this.label6.Text = "连接端口:";
            // 
            // pl_ad
            // 
            this.pl_ad.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.pl_ad.AutoScroll = true;
            this.pl_ad.BackColor = System.Drawing.SystemColors.Control;
            this.pl_ad.Controls.Add(this.lbl_Default);
            this.pl_ad.Location = new System.Drawing.Point(189, 132);
            this.pl_ad.Name = "pl_ad";
            this.pl_ad.Size = new System.Drawing.Size(779, 553);
            this.pl_ad.TabIndex = 0;
            // 
            // lbl_Default
            // 
            this.lbl_Default.Anchor = System.Windows.Forms.AnchorStyles.None;
            this.lbl_Default.Font = new System.Drawing.Font("微软雅黑", 28F);
            this.lbl_Default.Location = new System.Drawing.Point(83, 234);
            this.lbl_Default.Name = "lbl_Default";
            this.lbl_Default.Size = new System.Drawing.Size(596, 52);
            this.lbl_Default.TabIndex = 1;
            this.lbl_Default.Text = "请连接网络获取更多产品升级信息";
            this.lbl_Default.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // progressBar1
            // 
            this.progressBar1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.progressBar1.BackColor = System.Drawing.SystemColors.ControlDark;
            this.progressBar1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.progressBar1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.progressBar1.Controls.Add(this.lbl_Process);
            this.progressBar1.Location = new System.Drawing.Point(974, 660);
            this.progressBar1.Name = "progressBar1";
            this.progressBar1.Size = new System.Drawing.Size(215, 25);
            this.progressBar1.TabIndex = 36;
            // 
            // lbl_Process
            // 
            this.lbl_Process.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_Process.BackColor = System.Drawing.Color.Transparent;
            this.lbl_Process.Font = new System.Drawing.Font("微软雅黑", 10.5F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.lbl_Process.ForeColor = System.Drawing.Color.White;
            this.lbl_Process.Location = new System.Drawing.Point(0, 0);
            this.lbl_Process.Name = "lbl_Process";
            this.lbl_Process.Size = new System.Drawing.Size(215, 25);
            this.lbl_Process.TabIndex = 25;
            this.lbl_Process.Text = "0/0";
            this.lbl_Process.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // panel11
            // 
            this.panel11.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.panel11.BackgroundImage = Resources.横阴影;
            this.panel11.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.panel11.Location = new System.Drawing.Point(975, 684);
            this.panel11.Name = "panel11";
            this.panel11.Size = new System.Drawing.Size(215, 6);
            this.panel11.TabIndex = 35;
            // 
            // panel10
            // 
            this.panel10.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.panel10.BackgroundImage = Resources.竖阴影;
            this.panel10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.panel10.Location = new System.Drawing.Point(1189, 661);
            this.panel10.Name = "panel10";
            this.panel10.Size = new System.Drawing.Size(6, 25);
            this.panel10.TabIndex = 34;
            // 
            // panel9
            // 
            this.panel9.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.panel9.BackgroundImage = Resources.横阴影;
            this.panel9.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.panel9.Location = new System.Drawing.Point(8, 684);
            this.panel9.Name = "panel9";
            this.panel9.Size = new System.Drawing.Size(175, 6);
            this.panel9.TabIndex = 35;
            // 
            // panel8
            // 
            this.panel8.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)));
            this.panel8.BackgroundImage = Resources.竖阴影;
            this.panel8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.panel8.Location = new System.Drawing.Point(182, 132);
            this.panel8.Name = "panel8";
            this.panel8.Size = new System.Drawing.Size(6, 553);
            this.panel8.TabIndex = 34;
            // 
            // panel7
            // 
            this.panel7.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel7.BackgroundImage = Resources.横阴影;
            this.panel7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.panel7.Location = new System.Drawing.Point(189, 684);
            this.panel7.Name = "panel7";
            this.panel7.Size = new System.Drawing.Size(779, 6);
            this.panel7.TabIndex = 34;
            // 
            // panel6
            // 
            this.panel6.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel6.BackgroundImage = Resources.竖阴影;
            this.panel6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.panel6.Location = new System.Drawing.Point(969, 133);
            this.panel6.Name = "panel6";
            this.panel6.Size = new System.Drawing.Size(6, 553);
            this.panel6.TabIndex = 33;
            // 
            // panel5
            // 
            this.panel5.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panel5.BackgroundImage = Resources.右边框;
            this.panel5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.panel5.Controls.Add(this.bt_scan);
            this.panel5.Controls.Add(this.bt_clear_text);
            this.panel5.Controls.Add(this.rb_State);
            this.panel5.Location = new System.Drawing.Point(974, 132);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(220, 526);
            this.panel5.TabIndex = 32;
            // 
            // bt_scan
            // 
            this.bt_scan.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.bt_scan.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.bt_scan.Font = new System.Drawing.Font("微软雅黑", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.bt_scan.Location = new System.Drawing.Point(21, 470);
            this.bt_scan.Name = "bt_scan";
            this.bt_scan.Size = new System.Drawing.Size(87, 30);
            this.bt_scan.TabIndex = 17;
            this.bt_scan.Text = "扫描设备";
            this.bt_scan.UseVisualStyleBackColor = true;
            this.bt_scan.Click += new System.EventHandler(this.bt_scan_Click);
            // 
            // bt_clear_text
            // 
            this.bt_clear_text.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.bt_clear_text.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.bt_clear_text.Font = new System.Drawing.Font("微软雅黑", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.bt_clear_text.Location = new System.Drawing.Point(109, 470);
            this.bt_clear_text.Name = "bt_clear_text";
            this.bt_clear_text.Size = new System.Drawing.Size(87, 30);
            this.bt_clear_text.TabIndex = 16;
            this.bt_clear_text.Text = "清空文本";
            this.bt_clear_text.UseVisualStyleBackColor = true;
            this.bt_clear_text.Click += new System.EventHandler(this.bt_clear_text_Click);
            // 
            // rb_State
            // 
            this.rb_State.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.rb_State.BackColor = System.Drawing.Color.White;
            this.rb_State.Font = new System.Drawing.Font("微软雅黑", 10.5F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(134)));
            this.rb_State.ForeColor = System.Drawing.SystemColors.InfoText;
            this.rb_State.Location = new System.Drawing.Point(10, 10);
            this.rb_State.Name = "rb_State";
            this.rb_State.ReadOnly = true;
            this.rb_State.Size = new System.Drawing.Size(195, 450);
            this.rb_State.TabIndex = 15;
            this.rb_State.Text = "";
            this.rb_State.TextChanged += new System.EventHandler(this.rb_State_TextChanged);
            // 
            // pb_title
            // 
            this.pb_title.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pb_title.Image = ((System.Drawing.Image)(resources.GetObject("pb_title.Image")));
            this.pb_title.Location = new System.Drawing.Point(40, 25);
            this.pb_title.Name = "pb_title";
            this.pb_title.Size = new System.Drawing.Size(1158, 101);
            this.pb_title.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pb_title.TabIndex = 1;
            this.pb_title.TabStop = false;
            // 
            // panel4
            // 
            this.panel4.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.panel4.BackgroundImage = Resources.图标投影;
            this.panel4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.panel4.Controls.Add(this.lb_ad);
            this.panel4.Controls.Add(this.pb_ad);
            this.panel4.Location = new System.Drawing.Point(28, 292);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(120, 129);
            this.panel4.TabIndex = 33;
            // 
            // lb_ad
            // 
            this.lb_ad.BackColor = System.Drawing.Color.Gray;
            this.lb_ad.Cursor = System.Windows.Forms.Cursors.Hand;
            this.lb_ad.Font = new System.Drawing.Font("微软雅黑", 13F);
            this.lb_ad.ForeColor = System.Drawing.Color.White;
            this.lb_ad.Location = new System.Drawing.Point(0, 0);
            this.lb_ad.Name = "lb_ad";
            this.lb_ad.Size = new System.Drawing.Size(115, 25);
            this.lb_ad.TabIndex = 29;
            this.lb_ad.Text = "产品推荐";
            this.lb_ad.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lb_ad.Click += new System.EventHandler(this.pb_ad_Click);
            // 
            // pb_ad
            // 
            this.pb_ad.Cursor = System.Windows.Forms.Cursors.Hand;
            this.pb_ad.Image = Resources.广告未选中;
            this.pb_ad.Location = new System.Drawing.Point(0, 25);
            this.pb_ad.Name = "pb_ad";
            this.pb_ad.Size = new System.Drawing.Size(115, 100);
            this.pb_ad.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pb_ad.TabIndex = 28;
            this.pb_ad.TabStop = false;
            this.pb_ad.Click += new System.EventHandler(this.pb_ad_Click);
            // 
            // panel2
            // 
            this.panel2.Anchor = System.Windows.Forms.AnchorStyles.Left;
            this.panel2.BackgroundImage = Resources.图标投影;
            this.panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.panel2.Controls.Add(this.lb_device);
            this.panel2.Controls.Add(this.pb_device);
            this.panel2.Location = new System.Drawing.Point(28, 110);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(120, 129);
            this.panel2.TabIndex = 32;
            // 
            // lb_device
            // 
            this.lb_device.BackColor = System.Drawing.Color.Gray;
            this.lb_device.Cursor = System.Windows.Forms.Cursors.Hand;
            this.lb_device.Font = new System.Drawing.Font("微软雅黑", 13F);
            this.lb_device.ForeColor = System.Drawing.Color.White;
            this.lb_device.Location = new System.Drawing.Point(0, 0);
            this.lb_device.Name = "lb_device";
            this.lb_device.Size = new System.Drawing.Size(115, 25);
            this.lb_device.TabIndex = 29;
            this.lb_device.Text = "设备信息";
            this.lb_device.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lb_device.Click += new System.EventHandler(this.lb_device_Click);
            // 
            // pb_device
            // 
            this.pb_device.Cursor = System.Windows.Forms.Cursors.Hand;
            this.pb_device.Image = Resources.SystemSetting_On;
            this.pb_device.Location = new System.Drawing.Point(0, 25);
            this.pb_device.Name = "pb_device";
            this.pb_device.Size = new System.Drawing.Size(115, 100);
            this.pb_device.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pb_device.TabIndex = 28;
            this.pb_device.TabStop = false;
            this.pb_device.Click += new System.EventHandler(this.lb_device_Click);
            // 
            // GprsFrm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(214)))), ((int)(((byte)(214)))), ((int)(((byte)(214)))));
            this.ClientSize = new System.Drawing.Size(1198, 715);
            this.Controls.Add(this.pl_device_info);
            this.Controls.Add(this.pl_ad);
            this.Controls.Add(this.panel11);
            this.Controls.Add(this.panel10);
            this.Controls.Add(this.progressBar1);
            this.Controls.Add(this.panel9);
            this.Controls.Add(this.panel8);
            this.Controls.Add(this.panel7);
            this.Controls.Add(this.panel6);
            this.Controls.Add(this.panel5);
            this.Controls.Add(this.panel3);
            this.Controls.Add(this.pl_menu);
            this.Controls.Add(this.statusStrip1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(1043, 690);
            this.Name = "GprsFrm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "数据采集V2.0";
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.GprsFrm_FormClosed);
            this.Load += new System.EventHandler(this.GprsFrm_Load);
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.pl_menu.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.pl_device_info.ResumeLayout(false);
            this.pl_device_info.PerformLayout();
            this.pl_ad.ResumeLayout(false);
            this.progressBar1.ResumeLayout(false);
            this.panel5.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pb_title)).EndInit();
            this.panel4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pb_ad)).EndInit();
            this.panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pb_device)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
