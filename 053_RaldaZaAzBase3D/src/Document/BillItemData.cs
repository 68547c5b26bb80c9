    /*
     * Models a bill item built either from a database row or from a code, name and unit, adding
     * work contents, work characters and settable work traits to the identity fields kept by
     * BillQuotaBase. DeepClone goes through a private copy constructor that copies the base fields
     * and this class's three arrays.
     */
    using System;
    using System.Data;

    namespace RaldaZa.AzBase3D.Document
    {
        public class BillItemData : BillQuotaBase
        {
            /// <summary>
            /// Starts as an empty array, so the code/name/unit constructor leaves WorkContents
            /// non-null.
            /// </summary>
            private readonly string[] _workContents = new string[0];
            /// <summary>
            /// 本清单项目使用消耗量定额子目时包含的工序特征的元素
            /// </summary>
            private readonly string[] _workCharacters = new string[0];
            /// <summary>
            /// 本清单项目具有的工序名称元素
            /// </summary>
            private string[] _workTrait = new string[0];

            public override bool IsBill { get { return true; } }

            public string[] WorkContents
            {
                get { return this._workContents; }
            }

            public string[] WorkCharacters
            {
                get { return this._workCharacters; }
            }

            /// <summary>
            /// 本清单项目具有的工序名称元素
            /// </summary>
            public string[] WrokTraits
            {
                get { return this._workTrait; }
                set { this._workTrait = value; }
            }

            /// <summary>
            /// Fills the base from the ID, XMBH, XMMC, DW and LevelID columns; Convert.ToInt32
            /// throws if ID cannot convert to an integer.
            /// </summary>
            public BillItemData(DataRow drBillItem, string[] workCharacters)
                : base(Convert.ToInt32(drBillItem["ID"]),
                        drBillItem["XMBH"].ToString(),
                        drBillItem["XMMC"].ToString(),
                        drBillItem["DW"].ToString(),
                        drBillItem["LevelID"].ToString())
            {
                // Splits at each carriage return, so "A\rB" gives two entries, while text without
                // '\r' gives a one-element array.
                this._workContents = drBillItem["GZNR"].ToString().Split('\r');
                this._workCharacters = workCharacters;
            }

            /// <summary>
            /// Uses ID 0 and an empty level id, and leaves all three arrays empty.
            /// </summary>
            public BillItemData(string itemCode, string itemName, string itemUnit)
                : base(0, itemCode, itemName, itemUnit, "")
            {
            }

            private BillItemData(BillItemData billItemData)
                : base(billItemData)
            {
                this._workContents = billItemData._workContents;
                this._workTrait = billItemData._workTrait;
                this._workCharacters = billItemData._workCharacters;
            }

            public override BillQuotaBase DeepClone()
            {
                return new BillItemData(this);
            }
        }
    }
