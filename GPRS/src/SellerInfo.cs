/*
 * Groups a seller's name with a list of ProductResult items, plus a file name and file bytes, each
 * property simply storing and returning its field.
 */
using System.Collections.Generic;

namespace GPRS
{
    public class SellerInfo
    {
        /// <summary>销售商名称</summary>
        private string _sellerName;

        public string SellerName
        {

            get { return _sellerName; }

            set { _sellerName = value; }

        }
        /// <summary>包含产品列表</summary>
        private List<ProductResult> _products;

        /// <summary>
        /// The list is kept by reference and is null until assigned, so it must be set before
        /// products can be added through it.
        /// </summary>
        public List<ProductResult> Products
        {

            get { return _products; }

            set { _products = value; }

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

        public byte[] FileStream
        {

            get { return _fileStream; }

            set { _fileStream = value; }

        }
    }
}
