/*
 * Holds a set of string values with plain get and set access, each property reading and writing
 * its own backing field; only JZNUM changes what it stores.
 */
using System;

namespace GPRS
{
    /// <summary>
    /// 载入、生成物体的数据模型
    /// </summary>
    public class Model
    {
        private string name;
        private string ad;
        private string sn;
        private string unit;
        private string jznum;
        private string g;
        private string datalogn;
        public string Name
        {
            get { return name; }
            set { name = value; }
        }
        public string AD
        {
            get { return ad; }
            set { ad = value; }
        }
        public string SN
        {
            get { return sn; }
            set { sn = value; }
        }
        public string Unit
        {
            get { return unit; }
            set { unit = value; }
        }

        public string JZNUM
        {
            get { return jznum; }
            set
            {
                // An empty string is stored as "0", so JZNUM reads back "0" rather than empty; any
                // other value, such as "12", is kept as given.
                if (value.Equals(""))
                {
                    jznum = "0";
                }
                else
                {
                    jznum = value;
                }
            }
        }
        public string G { get => g; set => g = value; }
        public string DATALOGN { get => datalogn; set => datalogn = value; }
    }
}
