/*
 * Shows cross-reference results as tab pages, one per display name. Each page holds either a
 * details ListView or a centered Label. AddReferentService picks the kind of page from whether the
 * referent supplies column headers, finds or creates that page, then adds a row or sets the label
 * text. ReferentPageCollection forwards to the control's TabPages and, before any removal, moves
 * focus off pages that are about to disappear.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;

using ELDENIA.ADK.UI.CrossReferenceServices;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// Summary description for ReferentTabControl.
	/// </summary>
	public class ReferentTabControl : TabControl
	{
		private ReferentPageCollection m_pages;
		public ReferentTabControl()
		{
			m_pages=new ReferentPageCollection(this);
		}
		/// <summary>
		/// Matches on exact tab Text, so a plain TabPage with that name also counts.
		/// </summary>
		public bool ReferentExists(string Name)
		{
			if(GetReferentPage(Name)!=null)
				return true;
			return false;
		}

		/// <summary>
		/// Returns the first page with this Text; null if none, or if that page is not a
		/// ReferentPage.
		/// </summary>
		public ReferentPage GetReferentPage(string Name)
		{
			foreach(TabPage TP in TabPages)
			{
				if(TP.Text==Name)
					return TP as ReferentPage;
			}
			return null;
		}

		/// <summary>
		/// An existing page is returned whatever its kind, so a label page with this name comes
		/// back instead of a new list page.
		/// </summary>
		public ReferentPage GetReferentPage(string Name,ColumnHeader[] headers)
		{
			ReferentPage rp=GetReferentPage(Name);
			if (rp==null)
				return CreateReferentPageTemplate(Name,headers);
			return rp;
		}

		public void AddReferentService(XReferentBase ssb)
		{
			string vs=ssb.DisplayName;
			ColumnHeader[] headers=ssb.GetColumnHeaders();
			// The lookup matches both name and page kind, so a list page and a label page can
			// share one display name.
			ReferentPage rp=FindReferentPage(vs,headers!=null);
			if (headers!=null)
			{
				if (rp==null)
					rp=CreateReferentPageTemplate(vs,headers);
				// Each call appends one row, so calling again with the same referent adds a
				// duplicate row.
				rp.PageList.Items.Add(new ListViewItem(ssb.GetValues().Values));
			}
			else
			{
				if(rp==null)
					rp=CreateReferentPageTemplate(vs);
				// Only the first value is shown, and each later call for this name overwrites it.
				rp.PageLabel.Text=ssb.GetValues().Values[0];
			}
		}

		private ReferentPage FindReferentPage(string Name,bool list)
		{
			foreach(TabPage TP in TabPages)
			{
				ReferentPage rp=TP as ReferentPage;
				// The kind test depends on PageList and PageLabel casting the page's first child
				// control.
				if(TP.Text==Name && rp!=null && (list ? rp.PageList!=null : rp.PageLabel!=null))
					return rp;
			}
			return null;
		}

		public ReferentPageCollection ReferentPages
		{
			get{return m_pages;}
		}


		protected override void OnClick (EventArgs e)
		{
			base.OnClick(e);
			Focus();
		}
		/// <summary>
		/// The single child fills the page through Dock, so its size and location are overridden.
		/// </summary>
		private ReferentPage CreateReferentPageTemplate(string Name)
		{
			ReferentPage RP=new ReferentPage();
			Label L=new Label();
			L.Location=new Point(0,0);
			L.Size=new Size(50,50);
			L.Dock=DockStyle.Fill;
			L.TextAlign=ContentAlignment.MiddleCenter;
			RP.Controls.Add(L);
			RP.Text=Name;
			TabPages.Add(RP);
			return RP;
		}
		private ReferentPage CreateReferentPageTemplate(string Name,ColumnHeader[] headers)
		{
			ReferentPage RP=new ReferentPage();
			ListView LV=new ListView();
			LV.Location=new Point(0,0);
			LV.Size=new Size(50,50);
			LV.Dock=DockStyle.Fill;
			LV.View=View.Details;
			LV.GridLines=true;
			LV.HideSelection = false;
			LV.FullRowSelect = true;
			LV.Columns.AddRange(headers);
			RP.Controls.Add(LV);
			RP.Text=Name;
			TabPages.Add(RP);
			return RP;
		}
	}

	/// <summary>
	/// Summary description for ReferentPageCollection.
	/// </summary>
	public class ReferentPageCollection:IEnumerable
	{
		ReferentTabControl m_tabctrl;
		public ReferentPageCollection(ReferentTabControl stc)
		{
			m_tabctrl=stc;
		}

		/// <summary>
		/// Allow implementation of the foreach statement.
		/// </summary>
		IEnumerator IEnumerable.GetEnumerator()
		{
			return m_tabctrl.TabPages.GetEnumerator();
		}
		protected void SafeFocusBugFix()
		{
			// When focus is inside the tab control, the control itself becomes the form's active
			// control, so focus does not stay on a child of a page being removed.
			if (m_tabctrl.ContainsFocus)
			{
				Form tabForm = m_tabctrl.FindForm();
				if (tabForm != null)
					tabForm.ActiveControl = m_tabctrl;
			}
		}

		public void Add(ReferentPage page)
		{
			m_tabctrl.TabPages.Add(page);
		}
		public void AddRange(ReferentPage[] pages)
		{
			m_tabctrl.TabPages.AddRange(pages);
		}
		public void Remove(ReferentPage page)
		{
			SafeFocusBugFix();
			m_tabctrl.TabPages.Remove(page);
		}
		public void RemoveAt(int index)
		{
			SafeFocusBugFix();
			m_tabctrl.TabPages.RemoveAt(index);
		}
		public void Clear()
		{
			SafeFocusBugFix();
			m_tabctrl.TabPages.Clear();
		}
		public bool Contains(ReferentPage page)
		{
			return m_tabctrl.TabPages.Contains(page);
		}
		public int Count
		{
			get
			{
				return m_tabctrl.TabPages.Count;
			}
		}
		public int IndexOf(ReferentPage page)
		{
			return m_tabctrl.TabPages.IndexOf(page);
		}
	}
	/// <summary>
	/// Summary description for ReferentPage.
	/// </summary>
	public class ReferentPage:TabPage
	{
		public ReferentPage():base()
		{
		}
		public ListView PageList
		{
			get
			{
				// Both properties read Controls[0], so the page needs at least one child control.
				// The property for the other kind of control returns null.
				return Controls[0] as ListView;
			}
		}
		public Label PageLabel
		{
			get
			{
				return Controls[0] as Label;
			}
		}
	}
}
