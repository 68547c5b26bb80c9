/*
 * Holds the paint factor rows for one duct material name. The Material setter trims the name and
 * rejects empty names, while the constructor only trims.
 */
using RaldaZa.NetExtension;
using System;

namespace RaldaZa.AzBase3D.CalcParameter
{
    public class AirDuctHangerPaintMaterialB : NetExtension.DataEx.DataListManager<AirDuctHangerPaintB>
    {
        private string _material = "";
        public string Material
        {
            get { return _material; }
            set
            {
                // Trimming runs before the check, so whitespace-only names are rejected too.
                value = value.Trim();
                if (string.IsNullOrEmpty(value))
                {
                    throw new Exception("管道关键字不能为空！");
                }
                _material = value;
            }
        }
        public AirDuctHangerPaintMaterialB(string material)
        {
            _material = material.Trim();
        }
    }
}
