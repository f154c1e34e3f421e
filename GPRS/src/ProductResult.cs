/*
 * Carries one product's name, introduction, link, file name and file contents, with every property
 * a pass-through to its own private field and no checks on what is set.
 */
namespace GPRS
{
    public class ProductResult
    {
        /// <summary>产品名称</summary>
        private string _productName;

        public string ProductName
        {

            get { return _productName; }

            set { _productName = value; }

        }
        /// <summary>产品介绍</summary>
        private string _introduce;

        public string Introduce
        {

            get { return _introduce; }

            set { _introduce = value; }

        }
        /// <summary>产品链接</summary>
        private string _linkage;

        public string Linkage
        {

            get { return _linkage; }

            set { _linkage = value; }

        }

        /// <summary>产品文件名</summary>
        private string _fileName;

        public string FileName
        {

            get { return _fileName; }

            set { _fileName = value; }

        }

        /// <summary>文件流</summary>
        private byte[] _fileStream;

        /// <summary>
        /// Holds the file contents as a byte array, not a stream; the same array reference is
        /// stored and returned, so later changes to that array by a caller show through.
        /// </summary>
        public byte[] FileStream
        {

            get { return _fileStream; }

            set { _fileStream = value; }

        }
    }
}
