using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.PowerPoint;
using NordeDor.Common;
using NordeDor.ElviLio;
using NordeDor.ElviLio.Controls;
using NordeDor.ElviLio.Enums;
using NordeDor.ElviLio.WPFUtilities;
using NordeDor.PowerPointImport.Resources;
using NbImage = NordeDor.ElviLio.Graphics.Image;
using NbRichText = NordeDor.ElviLio.Graphics.RichText;
using PpShape = Microsoft.Office.Interop.PowerPoint.Shape;

namespace NordeDor.PowerPointImport
{
	public delegate void PowerPointImportEventHandler(object sender, NordeDorPowerPointEventArgs e);

	/// <summary>
	/// Turns a presentation into a notebook, one page per slide, through PowerPoint's object model.
	/// JPG and PNG place a picture of each slide on the background layer; Advanced places the
	/// slide's text as rich text and every other shape as a picture, and keeps the animations.
	/// ImportPresentation works on its own thread and reports through ppImportEvent: the slide
	/// count, each slide number and status text, then "done", "cancelled" or "exception".
	/// </summary>
	public class PowerPointImport : IDisposable
	{
		private const int PAGEWIDTH = 1024;
		private const int PAGEHEIGHT = 768;
		private const float DPI = 96f;

		private readonly string m_FileName;
		private readonly Guid m_ClassID;
		private readonly int m_UserType;
		private readonly PowerPointImportParentType m_ParentType;
		private readonly PowerPointImportType m_ImportType;
		private readonly bool m_FitToPage, m_KeepAspect;
		private readonly PowerPointSlideHorizontalJustify m_HJustify;
		private readonly PowerPointSlideVerticalJustify m_VJustify;
		private Application m_App;
		private Presentation m_Presentation;
		private NoteBook m_NoteBook;
		private Thread m_Thread;
		private volatile bool m_Cancel;
		// Joined with Path.Combine: the exported pictures are read back through GDI+, which under Mono maps no backslashes.
		private readonly string m_WorkFolder = Path.Combine(Environment.GetEnvironmentVariable("TEMP") ?? Path.GetTempPath(), "NordeDor");

		public event PowerPointImportEventHandler ppImportEvent;

		public PowerPointImport() { }

		/// <param name="teacherID">User type given to the imported objects (1 for the instructor).</param>
		public PowerPointImport(string fileName, Guid classID, int teacherID, PowerPointImportParentType parentType, PowerPointImportType importType,
			bool fitToPage, bool keepAspect, PowerPointSlideHorizontalJustify hJustify, PowerPointSlideVerticalJustify vJustify)
		{
			m_FileName = fileName;
			m_ClassID = classID;
			m_UserType = teacherID;
			m_ParentType = parentType;
			m_ImportType = importType;
			m_FitToPage = fitToPage;
			m_KeepAspect = keepAspect;
			m_HJustify = hJustify;
			m_VJustify = vJustify;
		}

		/// <summary>Set to stop a running import; the importer then reports "cancelled".</summary>
		public bool CancelConversion
		{
			get { return m_Cancel; }
			set { m_Cancel = value; }
		}

		public NoteBook ImportedNotebook
		{
			get { return m_NoteBook; }
		}

		/// <summary>
		/// Attaches to PowerPoint and opens the presentation, or, when PowerPoint is the parent,
		/// takes the presentation already open there. Returns 0 or an Errors code.
		/// </summary>
		public int InitializeImporter()
		{
			try
			{
				m_App = new Application();
			}
			catch (Exception ex)
			{
				Log.WriteException(ex);
				return Errors.ERR_PPT_APP_INITIALIZATION;
			}
			try
			{
				if (m_ParentType == PowerPointImportParentType.PowerPoint)
				{
					foreach (Presentation p in m_App.Presentations)
					{
						if (string.Equals(p.FullName, m_FileName, StringComparison.OrdinalIgnoreCase))
							m_Presentation = p;
					}
				}
				if (m_Presentation == null)
				{
					m_Presentation = m_App.Presentations.Open(m_FileName, MsoTriState.msoTrue, MsoTriState.msoFalse, MsoTriState.msoFalse);
				}
				Directory.CreateDirectory(Path.Combine(m_WorkFolder, "img30"));
				return Errors.DK_ERR_NONE;
			}
			catch (Exception ex)
			{
				Log.WriteException(ex);
				return Errors.ERR_PPT_APP_INITIALIZATION;
			}
		}

		/// <summary>Starts the conversion on its own thread; progress and the end come through ppImportEvent.</summary>
		public void ImportPresentation()
		{
			m_Thread = new Thread(ConvertSlides);
			m_Thread.Name = "PowerPointImport";
			// The rich-text conversion uses WPF controls, which need a single-threaded apartment.
			m_Thread.SetApartmentState(ApartmentState.STA);
			m_Thread.IsBackground = true;
			m_Thread.Start();
		}

		/// <summary>Saves the imported notebook in the temporary NordeDor folder and returns its path.</summary>
		public string SaveNotebook()
		{
			string path = Path.Combine(m_WorkFolder, Path.GetFileNameWithoutExtension(m_FileName) + ".dyn");
			int rc = m_NoteBook.Save(path);
			if (rc != Errors.DK_ERR_NONE)
				throw new IOException(Errors.getMessage(rc));
			return path;
		}

		/// <summary>Closes what the importer opened; a presentation open in the host PowerPoint stays open.</summary>
		public void ClosePowerPoint()
		{
			try
			{
				if (m_ParentType != PowerPointImportParentType.PowerPoint)
				{
					if (m_Presentation != null)
						m_Presentation.Close();
					if (m_App != null && m_App.Presentations.Count == 0)
						m_App.Quit();
				}
			}
			catch (Exception ex)
			{
				Log.WriteException(ex);
			}
			m_Presentation = null;
			m_App = null;
		}

		public void Dispose()
		{
			ClosePowerPoint();
			ppImportEvent = null;
		}

		private void Raise(NordeDorPowerPointEventArgs.EventID id, object arg)
		{
			PowerPointImportEventHandler handler = ppImportEvent;
			if (handler != null)
				handler(this, new NordeDorPowerPointEventArgs(id, new List<object> { arg }));
		}

		private void ConvertSlides()
		{
			try
			{
				int count = m_Presentation.Slides.Count;
				Raise(NordeDorPowerPointEventArgs.EventID.PROGRESS_BAR_MAX, count);
				Raise(NordeDorPowerPointEventArgs.EventID.STATUSUPDATE, Resources_rallevel.PreparingExport);
				NoteBook nb = new NoteBook(System.Windows.Forms.Application.ProductVersion, m_ClassID);
				for (int i = 1; i <= count; i++)
				{
					if (m_Cancel)
					{
						Raise(NordeDorPowerPointEventArgs.EventID.STATUSUPDATE, "cancelled");
						return;
					}
					Raise(NordeDorPowerPointEventArgs.EventID.STATUSUPDATE, string.Format("{0} {1}/{2}", Resources_rallevel.ExportingSlides, i, count));
					Slide slide = m_Presentation.Slides[i];
					nb.AddPage(m_ImportType == PowerPointImportType.Advanced ? ConvertAdvanced(slide) : ConvertPicture(slide));
					Raise(NordeDorPowerPointEventArgs.EventID.PROGRESS_BAR_TICK, i);
				}
				m_NoteBook = nb;
				Raise(NordeDorPowerPointEventArgs.EventID.STATUSUPDATE, "done");
			}
			catch (Exception ex)
			{
				Log.WriteException(ex);
				Raise(NordeDorPowerPointEventArgs.EventID.ERROR, ex.Message);
				Raise(NordeDorPowerPointEventArgs.EventID.STATUSUPDATE, "exception");
			}
		}

		#region Placement
		private float ScaleX
		{
			get
			{
				float sx = PAGEWIDTH / m_Presentation.SlideWidth, sy = PAGEHEIGHT / m_Presentation.SlideHeight;
				return !m_FitToPage ? DPI / 72f : m_KeepAspect ? Math.Min(sx, sy) : sx;
			}
		}

		private float ScaleY
		{
			get
			{
				float sx = PAGEWIDTH / m_Presentation.SlideWidth, sy = PAGEHEIGHT / m_Presentation.SlideHeight;
				return !m_FitToPage ? DPI / 72f : m_KeepAspect ? Math.Min(sx, sy) : sy;
			}
		}

		/// <summary>Where the slide's top-left corner lands on the page, from the justification.</summary>
		private DPoint SlideOrigin()
		{
			float spareX = PAGEWIDTH - m_Presentation.SlideWidth * ScaleX, spareY = PAGEHEIGHT - m_Presentation.SlideHeight * ScaleY;
			float x = m_HJustify == PowerPointSlideHorizontalJustify.Left ? 0 : m_HJustify == PowerPointSlideHorizontalJustify.Center ? spareX / 2 : spareX;
			float y = m_VJustify == PowerPointSlideVerticalJustify.Top ? 0 : m_VJustify == PowerPointSlideVerticalJustify.Center ? spareY / 2 : spareY;
			return new DPoint((int)Math.Max(0, x), (int)Math.Max(0, y));
		}

		private DPoint PagePoint(float left, float top)
		{
			DPoint origin = SlideOrigin();
			return new DPoint(origin.X + (int)(left * ScaleX), origin.Y + (int)(top * ScaleY));
		}
		#endregion

		/// <summary>JPG and PNG: one picture of the slide on the background layer, searchable through its slide text.</summary>
		private Page ConvertPicture(Slide slide)
		{
			string ext = m_ImportType == PowerPointImportType.PNG ? "PNG" : "JPG";
			int width = (int)(m_Presentation.SlideWidth * ScaleX), height = (int)(m_Presentation.SlideHeight * ScaleY);
			string file = Path.Combine(m_WorkFolder, Guid.NewGuid() + "." + ext.ToLower());
			RetryExtension.RetryAction(() => slide.Export(file, ext, width, height), 2, 100);
			StringBuilder text = new StringBuilder();
			foreach (PpShape shape in slide.Shapes)
			{
				if (shape.HasTextFrame == MsoTriState.msoTrue && shape.TextFrame.HasText == MsoTriState.msoTrue)
					text.AppendLine(shape.TextFrame.TextRange.Text.Replace('\r', '\n'));
			}
			Page page = new Page();
			page.AddItem(new NbImage(Guid.NewGuid(), (int)ObjectUserType.Background, SlideOrigin(), PAGEWIDTH, PAGEHEIGHT, file, width, height, text.ToString().Trim(), DPI));
			File.Delete(file);
			return page;
		}

		/// <summary>Advanced: text shapes become rich text, other shapes pictures, and the slide's animations are converted.</summary>
		private Page ConvertAdvanced(Slide slide)
		{
			Page page = new Page();
			Dictionary<int, Guid> objectIDs = new Dictionary<int, Guid>();
			Dictionary<Guid, NbRichText> texts = new Dictionary<Guid, NbRichText>();
			foreach (PpShape shape in slide.Shapes)
			{
				bool hasText = shape.HasTextFrame == MsoTriState.msoTrue && shape.TextFrame.HasText == MsoTriState.msoTrue;
				bool isPicture = shape.Type == MsoShapeType.msoPicture || (shape.Type == MsoShapeType.msoPlaceholder && shape.PlaceholderFormat.ContainedType == MsoShapeType.msoPicture);
				Guid id = Guid.NewGuid();
				if (hasText && !isPicture)
				{
					// Fitting moves and shrinks the shape, so a presentation the user has open in PowerPoint is left as it is.
					if (m_FitToPage && m_ParentType != PowerPointImportParentType.PowerPoint)
						TextSizeHelper.ResizeTextShape(shape);
					string rtf = ToRtf(shape.TextFrame.TextRange, ScaleY);
					string xaml = string.Empty;
					try
					{
						xaml = ToXaml(rtf);
					}
					catch (Exception ex)
					{
						Log.WriteException(ex);
					}
					NbRichText text = new NbRichText(id, m_UserType, DPI, PagePoint(shape.Left, shape.Top), PAGEWIDTH, PAGEHEIGHT,
						(int)(shape.Width * ScaleX), (int)(shape.Height * ScaleY), rtf, xaml, false);
					text.theCaption = shape.TextFrame.TextRange.Text.Replace('\r', '\n');
					page.AddItem(text);
					texts[id] = text;
				}
				else if (isPicture || shape.Type != MsoShapeType.msoPlaceholder)
				{
					int width = Math.Max(1, (int)(shape.Width * ScaleX)), height = Math.Max(1, (int)(shape.Height * ScaleY));
					string file = Path.Combine(m_WorkFolder, id + ".png");
					shape.Export(file, PpShapeFormat.ppShapeFormatPNG, width, height);
					page.AddItem(new NbImage(id, m_UserType, PAGEWIDTH, PAGEHEIGHT, PagePoint(shape.Left, shape.Top), file, width, height, DPI));
					File.Delete(file);
				}
				else
				{
					continue;
				}
				objectIDs[shape.Id] = id;
			}
			ConvertAnimations(slide, page, objectIDs, texts);
			return page;
		}

		private void ConvertAnimations(Slide slide, Page page, Dictionary<int, Guid> objectIDs, Dictionary<Guid, NbRichText> texts)
		{
			NordeDorIntermediateAnimationTimeLine timeline = new NordeDorIntermediateAnimationTimeLine();
			foreach (Effect effect in slide.TimeLine.MainSequence)
			{
				Guid id;
				if (!objectIDs.TryGetValue(effect.Shape.Id, out id))
					continue;
				NbRichText text;
				if (texts.TryGetValue(id, out text))
				{
					TextRange all = effect.Shape.TextFrame.TextRange;
					int indent = effect.Paragraph > 0 ? all.Paragraphs(effect.Paragraph, 1).IndentLevel : 1;
					NordeDorAnimationTextEffect textEffect = new NordeDorAnimationTextEffect(effect.Paragraph, all.Count, id, effect.EffectType,
						effect.Timing.TriggerType, effect.EffectInformation.BuildByLevelEffect, indent);
					textEffect.DisplayText = text.theCaption;
					textEffect.DisplayRTF = text.RTF;
					textEffect.DisplayXaml = text.Xaml;
					textEffect.PowerPointShapeName = effect.Shape.Name;
					timeline.MainSequence.Add(textEffect);
				}
				else
				{
					NordeDorAnimationPictureEffect pictureEffect = new NordeDorAnimationPictureEffect(id, effect.EffectType, effect.Timing.TriggerType, effect.EffectInformation.BuildByLevelEffect);
					pictureEffect.PowerPointShapeName = effect.Shape.Name;
					timeline.MainSequence.Add(pictureEffect);
				}
			}
			if (timeline.ContainsSupportedAnimationEffects())
			{
				List<NordeDor.ElviLio.Graphics.Animation> animations = AnimationsConverter.ConvertToNativeNordeDorAnimationEffects(ref timeline);
				page.AddAnimationItem(animations);
				foreach (NordeDor.ElviLio.Graphics.Animation a in animations)
				{
					NbRichText text;
					if (texts.TryGetValue(a.ObjectID, out text))
						text.HasAnimation = true;
				}
			}
			timeline.Dispose();
		}

		/// <summary>Kept apart so that a machine without WPF fails only here, where the caller catches it.</summary>
		[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
		private static string ToXaml(string rtf)
		{
			return RichTextConverter.ConvertRTFtoXaml(rtf);
		}

		/// <summary>
		/// Writes the text range as RTF: one font and colour table, one \par per paragraph, and the
		/// runs' font, size (scaled with the slide), bold, italic, underline and colour.
		/// </summary>
		private static string ToRtf(TextRange range, float scale)
		{
			List<string> fonts = new List<string>();
			List<int> colors = new List<int>();
			StringBuilder body = new StringBuilder();
			for (int p = 1; p <= range.Count; p++)
			{
				TextRange para = range.Paragraphs(p, 1);
				Font font = para.Font;
				if (!fonts.Contains(font.Name)) fonts.Add(font.Name);
				if (!colors.Contains(font.Color.RGB)) colors.Add(font.Color.RGB);
				string align = para.ParagraphFormat.Alignment == PpParagraphAlignment.ppAlignCenter ? "\\qc" : para.ParagraphFormat.Alignment == PpParagraphAlignment.ppAlignRight ? "\\qr" : "\\ql";
				body.AppendFormat("\\pard{0}\\li{1}\\f{2}\\cf{3}\\fs{4}{5}{6}{7} ", align, (para.IndentLevel - 1) * 360, fonts.IndexOf(font.Name), colors.IndexOf(font.Color.RGB) + 1,
					(int)Math.Round(font.Size * scale * 72f / DPI * 2), font.Bold == MsoTriState.msoTrue ? "\\b" : "\\b0", font.Italic == MsoTriState.msoTrue ? "\\i" : "\\i0", font.Underline == MsoTriState.msoTrue ? "\\ul" : "\\ulnone");
				foreach (char c in para.Text)
				{
					if (c == '\\' || c == '{' || c == '}') body.Append('\\').Append(c);
					else if (c == '\v') body.Append("\\line ");
					else if (c > 127) body.Append("\\u").Append((int)c).Append('?');
					else body.Append(c);
				}
				body.Append("\\par\r\n");
			}
			StringBuilder rtf = new StringBuilder("{\\rtf1\\ansi\\deff0{\\fonttbl");
			for (int i = 0; i < fonts.Count; i++) rtf.AppendFormat("{{\\f{0} {1};}}", i, fonts[i]);
			rtf.Append("}{\\colortbl ;");
			foreach (int c in colors) rtf.AppendFormat("\\red{0}\\green{1}\\blue{2};", c & 0xFF, (c >> 8) & 0xFF, (c >> 16) & 0xFF);
			return rtf.Append("}\r\n").Append(body).Append('}').ToString();
		}
	}
}
