/*
 * Pairs one batch of FamilyLibraryFileInfo records with a separately stored total. Count is never
 * derived from List, so a List of 3 items can arrive with Count 40, and List stays null until
 * assigned.
 */
using System.Collections.Generic;

namespace FENLALIO.Model.FiveDAPIModel
{
    public class FamilyLibraryFileListData
    {
        private List<FamilyLibraryFileInfo> _list;
        private int _count;

        #region Entity

        /// <summary>
        /// 列表
        /// </summary>
        public List<FamilyLibraryFileInfo> List
        {
            get
            {
                return _list;
            }
            set
            {
                _list = value;
            }
        }
        /// <summary>
        /// 总条数
        /// </summary>
        public int Count
        {
            get
            {
                return _count;
            }
            set
            {
                _count = value;
            }
        }

        #endregion Entity
    }
}
