using System.Collections.Generic;
using System.Windows.Forms;
using System;
using System.Linq;

namespace Model
{
	/// <summary>
	/// Keeps up to five recently opened file names, together with a matching menu item for each.
	/// </summary>
	[Serializable()]
	public sealed class MRUFiles
	{
		/// <summary>
        /// Считаем сколько элементов можно хранить в MRU листе
		/// </summary>
		private int ListCapacity;
		List <ToolStripMenuItem> MenuItems = new List<ToolStripMenuItem>();
        List <string> strMenuItems = new List<string>();
	
        // --- Методы реализации ---
        /// <summary>
        /// Метод позволяет нам добавить новые пункты меню, смотря на определенные условия
        /// </summary>
        /// <param name="menuItem">Какой пункт мы хотим добавить </param>
        public void AddFile(string menuItem)
		{
            // Names already listed are ignored, so no duplicates appear and an existing entry is
            // not moved up.
            if (!strMenuItems.Contains(menuItem))
           {
				// New names go to the end; once full, the oldest entry at index 0 is dropped first.
				if (MenuItems.Count < 5 || MenuItems.Count == 0) {
                MenuItems.Add(new ToolStripMenuItem(menuItem));
                strMenuItems.Add(menuItem);
            }
            else
    {
                    // Both lists are changed the same way so that file names and menu items keep
                    // matching indexes.
                    strMenuItems.RemoveAt(0);
                    strMenuItems.Add(menuItem);
                    MenuItems.RemoveAt(0);
                    MenuItems.Add(new ToolStripMenuItem(menuItem));
    } //--- Конец условия ---
            }        
        }

		/// <summary>
        /// Метод позволяющий очистить список MRU Files
		/// </summary>
		public void Clear()
		{
			//--- Очистка списка MRU Files
			MenuItems.Clear();
			strMenuItems.Clear();
		}
		
		/// <summary>
		/// Returns a copy of the array, so changes to it do not affect the list.
		/// </summary>
		public ToolStripMenuItem[] GetMenuItems()
		{
			return MenuItems.ToArray();
		}

        public string[] GetFileNames()
        {
            return strMenuItems.ToArray();
        }
	}
}
