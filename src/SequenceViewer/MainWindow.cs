/*
 * Shows a GenBank DNA or RNA sequence one page at a time on a WPF canvas as coloured base tiles in
 * rows. Under each row are lanes of feature bars that can be selected, hidden, added, edited,
 * deleted and saved back to a file. Loading keeps the first parsed sequence's bytes in
 * SequenceData and calls RepaintCanvas for page 1. Each repaint clears the canvas, clamps the
 * range, can re-lay out features into lanes, fills the feature list, draws the bases and then
 * draws the bars. Layout values are fields shared by these steps, so GetSequenceFeatures must run
 * before drawing a new range. The mouse handlers snap canvas positions to tile and row boundaries
 * for a cursor line and for a selection, which adding an annotation turns into base numbers.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

using System.IO;

using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Shapes;

using Bio;

namespace SequenceViewer
{
	/// <summary>
	/// Interaction logic for MainWindow.xaml
	/// </summary>
	public partial class MainWindow : Window
	{
		/// <summary>
		/// Keyed by the raw byte of a base letter, as stored in SequenceData. The constructor fills
		/// it for both letter cases.
		/// </summary>
		Dictionary<byte, Color> NucleotideColorScheme = new Dictionary<byte, Color>();
		/// <summary>
		/// Tile side in pixels: 16 at 100 % zoom, and RECT_DIMM * percent / 100 after
		/// txtZoom_KeyUp. For example, 20 % gives 3 and 200 % gives 32.
		/// </summary>
		int RectangleDimension = RECT_DIMM;
		/// <summary>
		/// Height of the band under each base row that holds the feature lanes. 32 is only the
		/// starting value: GetSequenceFeatures and the zoom handler set it to lanes *
		/// (AnnotationHeight + AnnotationGapHeight) + tile size. For example, 2 lanes at tile 16
		/// give 2 * 17 + 16 = 50.
		/// </summary>
		int RowGapHeight = 32;
		int AnnotationHeight = 16;
		int AnnotationGapHeight = 1;
		/// <summary>
		/// Tile size at 100 % zoom. DrawSequence also uses it to scale the label spacing.
		/// </summary>
		const int RECT_DIMM = 16;



		/// <summary>
		/// Builds the cursor line, both selection marks and both shading polygons once. Later code
		/// only adds these objects to the canvas, removes them or moves their points.
		/// </summary>
		public MainWindow()
		{
			InitializeComponent();

			NucleotideColorScheme.Add((byte)'A', Colors.RoyalBlue);
			NucleotideColorScheme.Add((byte)'C', Colors.Orange);
			NucleotideColorScheme.Add((byte)'G', Colors.OrangeRed);
			NucleotideColorScheme.Add((byte)'T', Colors.MediumSpringGreen);
			NucleotideColorScheme.Add((byte)'a', Colors.RoyalBlue);
			NucleotideColorScheme.Add((byte)'c', Colors.Orange);
			NucleotideColorScheme.Add((byte)'g', Colors.OrangeRed);
			NucleotideColorScheme.Add((byte)'t', Colors.MediumSpringGreen);

			this.LocationCursor = new Line() { Stroke = new SolidColorBrush(Colors.Red), StrokeThickness = 1 };

			this.SelectionStartMark = new Line()
			{
				Stroke = new SolidColorBrush(Colors.Green),
				StrokeThickness = 3
			};

			this.SelectionEndMark = new Line()
			{
				Stroke = new SolidColorBrush(Colors.Green),
				StrokeThickness = 3
			};

			// The polygons start with an empty point collection so the mouse handlers can simply
			// Clear and Add points.
			this.AreaBeforeSelection = new Polygon() { Points = new PointCollection() };
			this.AreaAfterSelection = new Polygon() { Points = new PointCollection() };

			
			// White at alpha 160 dims the bases outside the selection while still letting them
			// show through.
			this.AreaBeforeSelection.Fill = new SolidColorBrush(Color.FromArgb(160, 255, 255, 255));
			this.AreaAfterSelection.Fill = new SolidColorBrush(Color.FromArgb(160, 255, 255, 255));
		}

		/// <summary>
		/// Holds the bytes from seq.ToArray(). It is indexed from 0, while every position shown in
		/// the UI counts from 1.
		/// </summary>
		private byte[] SequenceData;

		/// <summary>
		/// Tiles per row: the ceiling of canvas width / tile size, minus one.
		/// </summary>
		private int NumberOfBasesPerLine;
		/// <summary>
		/// Stays null until a load succeeds; the mouse and button handlers test it.
		/// </summary>
		private ISequence CurrentSequence { get; set; }

		private Line LocationCursor;

		/// <summary>
		/// Set once a drag has moved away from the mouse-down point and the selection visuals were
		/// added. MouseUp reads it to tell a drag from a plain click.
		/// </summary>
		bool SelectionMode;

		Polygon AreaBeforeSelection;
		Polygon AreaAfterSelection;

		Line SelectionStartMark;
		Line SelectionEndMark;

		/// <summary>
		/// Only A, C, G and T in either case have a colour of their own; any other byte, such as U
		/// or N, is drawn light grey.
		/// </summary>
		private void DrawNucleotide(int top, int left, int width, int height, byte nucleotide)
		{
			// The rectangle is added before the text block, so the letter paints on top of its
			// tile.
			Rectangle rectangle = new Rectangle();
			this.mainCanvas.Children.Add(rectangle);
			Canvas.SetTop(rectangle, top);
			Canvas.SetLeft(rectangle, left);
			rectangle.Width = width;
			rectangle.Height = height;
			rectangle.Fill = new SolidColorBrush(NucleotideColorScheme.ContainsKey(nucleotide) ? NucleotideColorScheme[nucleotide] : Colors.LightGray);
			rectangle.Stroke = new SolidColorBrush(Colors.Black);
			rectangle.StrokeThickness = .25;

			TextBlock textBlock = new TextBlock();
            this.mainCanvas.Children.Add(textBlock);
            Canvas.SetTop(textBlock, top);
			Canvas.SetLeft(textBlock, left);
			textBlock.Width = width;
			textBlock.Height = height;
			textBlock.TextAlignment = TextAlignment.Center;
			textBlock.Text = ((char)nucleotide).ToString();
			// The letter is 0.7 of the tile height, so a 16 px tile gets an 11.2 pt font.
			textBlock.FontSize = .7 * height;
		}

		/// <summary>
		/// start and end are 1-based and inclusive, so i runs over the 0-based array indexes start
		/// - 1 to end - 1. For example, page 2 of 1000 bases gives i = 1000..1999. When no base is
		/// drawn, top stays 0.
		/// </summary>
		private void DrawSequence(int start, int end)
		{
			int row = 0;
			int column = 0;
			int top = 0;
			int left=0;

			// Counts from 1 for the first tile of the page, so start + basesDrawn - 1 is the
			// 1-based position of the current base.
			int basesDrawn = 0;
			for (int i = start - 1; i < end; i++)
			{
				basesDrawn++;
				// Each row is one tile plus RowGapHeight tall, and the first RectangleDimension is
				// left free for position labels.
				// Example: 16 and 32 put rows at 16, 64, 112.
				top = row * (this.RectangleDimension + this.RowGapHeight) + this.RectangleDimension;
				// Uses the column before it is incremented below, so the first base of a row sits
				// at left 0.
				left = column * this.RectangleDimension;
				this.DrawNucleotide(top, left, this.RectangleDimension, this.RectangleDimension, this.SequenceData[i]);
				
				column++;

				// The label interval is ten tiles at 100 %, scaled by the tile size in use. At 100 %
				// (16) the label falls on bases 1, 11, 21 of the page; at 200 % (32) on every 5th base.
				if (basesDrawn % (10 * RECT_DIMM / this.RectangleDimension) == 1)
				{
					// The integer division in the interval means that at 20 % zoom (tile 3) labels
					// come every 160 / 3 = 53 bases.
					TextBlock positionLabel = new TextBlock();
					positionLabel.Height = this.RectangleDimension;
					
					// For example, a page starting at 1001 with basesDrawn 11 gets the label 1011.
					positionLabel.Text = (start + basesDrawn - 1).ToString();
					positionLabel.FontSize = .6 * this.RectangleDimension;

					this.mainCanvas.Children.Add(positionLabel);

					// The label goes into the strip of one tile height that DrawSequence leaves
					// free above each row.
					System.Windows.Controls.Canvas.SetTop(positionLabel, top - this.RectangleDimension);
					System.Windows.Controls.Canvas.SetLeft(positionLabel, left);

					Line tickLine = new Line() { Stroke = new SolidColorBrush(Colors.Black), StrokeThickness = 1 };

					this.mainCanvas.Children.Add(tickLine);
					// Canvas.SetTop and SetLeft place the line's origin. X1 and Y1 stay 0, so the
					// line is a vertical tick rising 0.2 tile (3.2 px at 16) from the top centre
					// of the tile.
					System.Windows.Controls.Canvas.SetTop(tickLine, top);
					System.Windows.Controls.Canvas.SetLeft(tickLine, left + this.RectangleDimension / 2);
					tickLine.X2 = tickLine.X1;
					tickLine.Y2 = tickLine.Y1 - 0.2 * this.RectangleDimension;
				}

				// Wraps after NumberOfBasesPerLine tiles. This must match the column and row
				// arithmetic used by DrawSequenceFeatures and the mouse handlers.
				if (column >= this.NumberOfBasesPerLine)
				{
					column = 0;
					row++;
				}
			}

			// Makes room for the last row's tile and its feature band. For example, a last row at
			// 112 with tile 16 and gap 32 gives 160.
			this.mainCanvas.Height = top + this.RectangleDimension + this.RowGapHeight;
		}

		/// <summary>
		/// Only the file name is captured here; parsing is deferred so the wait screen can show
		/// first.
		/// </summary>
		private void btnLoadSequence_Click(object sender, RoutedEventArgs e)
		{
			Microsoft.Win32.OpenFileDialog openFileDialog = new Microsoft.Win32.OpenFileDialog() { RestoreDirectory = true,
				Multiselect = false };
			openFileDialog.Filter = "Genbank File (*.gbk) | *.gbk";
			if (openFileDialog.ShowDialog().Value)
			{
				string openFileName = openFileDialog.FileName;
				this.ShowWaitScreen();
				// Both calls queue at Background priority, which runs after rendering, so the wait
				// screen paints before the parse blocks the UI thread. Same-priority items run in
				// the order queued, so the load completes before HideWaitScreen runs.
				this.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Background, new LoadSequenceDelegate(this.LoadSequence), openFileName);
				this.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Background, new HideScreenDelegate(this.HideWaitScreen));

				// The panels become visible as soon as a file is chosen, even if the load later
				// fails.
				this.Viewer.Visibility = System.Windows.Visibility.Visible;
				this.FeaturePanel.Visibility = System.Windows.Visibility.Visible;
				this.ButtonsPanels.Visibility = System.Windows.Visibility.Visible;
			}
		}

		private delegate void LoadSequenceDelegate(string file);

		/// <summary>
		/// Only the first sequence the parser yields is looked at: it is either rejected with a
		/// message or shown, and the loop breaks either way. Parse errors become a message box. The
		/// buttons then follow whether any sequence is held, which may be one from an earlier load.
		/// </summary>
		private void LoadSequence(string fileName)
		{
			Bio.IO.ISequenceParser parser = new Bio.IO.GenBank.GenBankParser(fileName);
			try
			{
				IEnumerable<ISequence> sequences = parser.Parse();
				if (sequences != null)
				{
					foreach (ISequence seq in sequences)
					{
						// Compares the alphabet against the library's DNA and RNA instances; any
						// other alphabet is refused.
						if (seq.Alphabet != Alphabets.DNA && seq.Alphabet != Alphabets.RNA)
						{
							MessageBox.Show("The selected sequence must be either DNA or RNA", Properties.Resources.ApplicationName);
							break;
						}

						this.CurrentSequence = seq;
						this.SequenceData = seq.ToArray();

						// Ceiling division: 2500 bases with pages of 1000 give (2500 + 999) / 1000
						// = 3 pages.
						this.totalPages = (this.SequenceData.Length + this.pageSize - 1) / this.pageSize;
						this.tbTotalPages.Text = this.totalPages.ToString();

						this.currentPage = 1;
						this.txtPage.Text = this.currentPage.ToString();

						this.Cursor = Cursors.Wait;
						// pageSize is passed as the end even for short sequences; RepaintCanvas
						// clamps it to the data length.
						this.RepaintCanvas(true, 1, this.pageSize);
						this.Cursor = Cursors.Arrow;

						this.ResetPageLinks();

						break;
					}
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, Properties.Resources.ApplicationName);
			}

			this.btnSaveSequence.IsEnabled = this.CurrentSequence != null;
			this.btnAddAnnotation.IsEnabled = this.CurrentSequence != null;
		}

		/// <summary>
		/// reloadFeatures false keeps the current lanes, which the zoom handler uses after
		/// recomputing the row gap itself. Features are laid out before DrawSequence because that
		/// call reads the NumberOfBasesPerLine and RowGapHeight set by GetSequenceFeatures, and
		/// DrawSequenceFeatures reads AnnotationLines.
		/// </summary>
		private void RepaintCanvas(bool reloadFeatures, int start, int end)
		{
			// This also removes the cursor, selection marks and polygons. DrawSequenceFeatures
			// adds the cursor back at the end.
			this.DeleteChildrenRecursive(this.mainCanvas);

			// For example, with 2500 bases, page 3 asks for 2001..3000 and is cut to 2001..2500.
			if (end > this.SequenceData.Length)
				end = this.SequenceData.Length;
			
			if(reloadFeatures)
				this.GetSequenceFeatures(start, end);

			this.PopulateFeatureList(start, end);
			this.DrawSequence(start, end);
			this.DrawSequenceFeatures(start, end);
		}

		private delegate void HideScreenDelegate();

		private void ShowWaitScreen()
		{
			this.WaitBorder.Visibility = Visibility.Visible;
			this.WaitSign.Visibility = Visibility.Visible;
		}

		private void HideWaitScreen()
		{
			this.WaitBorder.Visibility = Visibility.Collapsed;
			this.WaitSign.Visibility = Visibility.Collapsed;
		}

		/// <summary>
		/// MaxFeaturesDepth is the number of feature lanes. AnnotationLines holds one list per
		/// lane, and a lane stays null until a feature is placed in it.
		/// </summary>
		int MaxFeaturesDepth;
		List<Bio.IO.GenBank.FeatureItem>[] AnnotationLines;

		/// <summary>
		/// These three maps link a feature to its bars (one per row it crosses), a bar to its
		/// feature, and a bar to its label. DrawSequenceFeatures rebuilds them, and clicks and the
		/// list checkboxes use them.
		/// </summary>
		Dictionary<Bio.IO.GenBank.FeatureItem, List<Rectangle>> AnnotationRectanglesMap = new Dictionary<Bio.IO.GenBank.FeatureItem, List<Rectangle>>();
		Dictionary<Rectangle, Bio.IO.GenBank.FeatureItem> RectangleAnnotationMap = new Dictionary<Rectangle, Bio.IO.GenBank.FeatureItem>();
		Dictionary<Rectangle, TextBlock> RectangleTextBlockMap = new Dictionary<Rectangle, TextBlock>();

		/// <summary>
		/// Draws lane i's features at lane offset i under each row. Each feature is clipped to the
		/// page and split into one rounded bar per row it crosses.
		/// </summary>
		private void DrawSequenceFeatures(int start, int end)
		{
			this.AnnotationRectanglesMap.Clear();
			this.RectangleAnnotationMap.Clear();
			this.RectangleTextBlockMap.Clear();

			for (int i = 0; i < AnnotationLines.Length; i++)
			{
				foreach (Bio.IO.GenBank.FeatureItem f in AnnotationLines[i])
				{
					// Clips the feature to the page. For example, feature 950..1100 on page
					// 1001..2000 gives 1001..1100 and a width of 100.
					int realEnd = (f.Location.LocationEnd > end) ? end : f.Location.LocationEnd;
					int realStart = (f.Location.LocationStart < start) ? start : f.Location.LocationStart;

					int width = realEnd - realStart + 1;

					// Column and row of the feature's first base on the page; a feature that
					// begins before the page starts at row 0, column 0. For example, 56 per line,
					// page start 1, feature start 120: 119 % 56 = 7, 119 / 56 = 2.
					int x = (f.Location.LocationStart < start) ? 0 : ((f.Location.LocationStart - start) % NumberOfBasesPerLine);
					int y = (f.Location.LocationStart < start) ? 0 : ((f.Location.LocationStart - start) / NumberOfBasesPerLine);

					Rectangle rectangle;
					TextBlock textBlock;

					// Each pass makes one bar. If the rest fits on the row the loop exits and the
					// width is set after it; otherwise the bar fills to the row end and the rest
					// moves to the next row. For example, 56 per line, x 50, width 20: the first
					// bar is 6 tiles, then 14 remain at x 0, which fits.
					while (true)
					{
						rectangle = new Rectangle() { RadiusX = 5, RadiusY = 5 };
						rectangle.Fill = new SolidColorBrush(Colors.LemonChiffon);
						rectangle.Stroke = new SolidColorBrush(Colors.Black);
						this.mainCanvas.Children.Add(rectangle);
						rectangle.Height = AnnotationHeight;

						textBlock = new TextBlock();
						textBlock.Foreground = new SolidColorBrush(Colors.Maroon);
						this.mainCanvas.Children.Add(textBlock);
						textBlock.Height = AnnotationHeight;
						textBlock.Text = f.Label;
						textBlock.FontSize = .7 * AnnotationHeight;
						textBlock.Padding = new Thickness(5, 0, 0, 0);

						// The Tag lets tb_MouseDown go from the clicked label to its bar and then,
						// through RectangleAnnotationMap, to the feature.
						textBlock.Tag = rectangle;

						ToolTip tip = new ToolTip();

						tip.Background = new SolidColorBrush(Color.FromArgb(128, 0, 50, 200));
						tip.Foreground = new SolidColorBrush(Colors.White);
						StringBuilder sb = new StringBuilder();

						sb.AppendLine("Label: " + f.Label);
						sb.AppendLine("Length: " + (f.Location.LocationEnd - f.Location.LocationStart + 1).ToString());
						sb.AppendLine("Interval: " + f.Location.LocationStart.ToString() + ".." + f.Location.LocationEnd.ToString());
						
						// A single value, or several joined with ", ", is cut to 47 characters
						// plus "..." once it passes 50, so the line stays at 50 characters. A
						// qualifier with no values adds no line.
						foreach (KeyValuePair<string, List<string>> pair in f.Qualifiers)
						{
							if(pair.Value.Count == 1)
								sb.AppendLine(pair.Key + ": " + (pair.Value[0].Length > 50 ? pair.Value[0].Substring(0, 47) + "..." : pair.Value[0]));
							else if(pair.Value.Count > 1)
							{
								string value = pair.Value[0];
								for(int i2 = 1; i2 < pair.Value.Count; i2++)
									value += ", " + pair.Value[i2];
								
								sb.AppendLine(pair.Key + ": " + (value.Length > 50 ? value.Substring(0, 47) + "..." : value));
							}
						}

						tip.Content = sb.ToString();
						
						textBlock.ToolTip = tip;
						// The top is the row band offset, plus two tiles (label strip and bases),
						// plus the lane offset, plus one gap. For example, tile 16, gap 50, row 1,
						// lane 1: 66 + 32 + 17 + 1 = 116, just under lane 0 at 99.
						Canvas.SetTop(rectangle, y * (RowGapHeight + this.RectangleDimension) + 2 * this.RectangleDimension + i * (this.AnnotationHeight + this.AnnotationGapHeight) + AnnotationGapHeight);
						Canvas.SetLeft(rectangle, x * this.RectangleDimension);
						Canvas.SetTop(textBlock, y * (RowGapHeight + this.RectangleDimension) + 2 * this.RectangleDimension + i * (this.AnnotationHeight + this.AnnotationGapHeight) + AnnotationGapHeight);
						Canvas.SetLeft(textBlock, x * this.RectangleDimension);

						if (!this.AnnotationRectanglesMap.ContainsKey(f))
							this.AnnotationRectanglesMap[f] = new List<Rectangle>();

						this.AnnotationRectanglesMap[f].Add(rectangle);
						this.RectangleAnnotationMap.Add(rectangle, f);
						this.RectangleTextBlockMap.Add(rectangle, textBlock);

						// The label is added after its bar and covers it, so the click handler is
						// attached to the label.
						textBlock.MouseDown += new MouseButtonEventHandler(tb_MouseDown);


						if (x + width <= NumberOfBasesPerLine)
							break;

						// Both widths are set together so the label clips to its bar.
						rectangle.Width = textBlock.Width = (NumberOfBasesPerLine - x) * this.RectangleDimension;
						width -= NumberOfBasesPerLine - x;
						x = 0;
						y++;
					}

					rectangle.Width = textBlock.Width = width * this.RectangleDimension;
				}
			}

			// The cursor is added last so it draws above every bar.
			this.mainCanvas.Children.Add(LocationCursor);
		}

		List<Rectangle> SelectedRectangles;
		Bio.IO.GenBank.FeatureItem SelectedAnnotation;

		/// <summary>
		/// Highlights all the bars of the clicked feature and enables Edit and Delete.
		/// mainCanvas_MouseDown skips its unselect step while AnnotationSelected is true and then
		/// clears the flag, so a click that reaches both handlers keeps the selection.
		/// </summary>
		private void tb_MouseDown(object sender, MouseButtonEventArgs e)
		{
			// A right-button click leaves the selection as it is.
			if (e.RightButton == MouseButtonState.Pressed)
				return;

			this.UnselectAnnotation();

			this.SelectedRectangles = this.AnnotationRectanglesMap[RectangleAnnotationMap[(Rectangle)((TextBlock)sender).Tag]];

			foreach (Rectangle rect in this.SelectedRectangles)
			{
				rect.StrokeThickness = 2;
				rect.Fill = new SolidColorBrush(Colors.LightBlue);
			}

			this.AnnotationSelected = true;
			this.SelectedAnnotation = RectangleAnnotationMap[(Rectangle)((TextBlock)sender).Tag];
			
			this.btnEditAnnotation.IsEnabled = true;
			this.btnDeleteAnnotation.IsEnabled = true;
		}

		/// <summary>
		/// Finds the lane count needed: for every start and end point of the features overlapping
		/// the range, it counts how many features cover that point and returns the largest count.
		/// For example, features 10..20 and 15..30 give points 10, 15, 20, 30 with counts 1, 2, 2,
		/// 1, so 2.
		/// </summary>
		private int GetMaxFeaturesDepth(ISequence seq, int start, int end)
		{
			List<Bio.IO.GenBank.FeatureItem> list = ((Bio.IO.GenBank.GenBankMetadata)seq.Metadata["GenBank"]).Features.All.Where(f => f.Location.LocationStart <= end && f.Location.LocationEnd >= start).ToList();

			SortedList<int, int> sortedBasesList = new SortedList<int, int>();
			// Drops "source" features to match the filters in GetSequenceFeatures and
			// PopulateFeatureList.
			list.RemoveAll(f => f.Key == "source");

			// With no features there are 0 lanes, so the row gap becomes one tile and
			// AnnotationLines is empty.
			if (list.Count == 0)
				return 0;

			foreach(Bio.IO.GenBank.FeatureItem f in list)
			{
				// A shared start or end point collapses to a single key.
				sortedBasesList[f.Location.LocationStart] = 0;
				sortedBasesList[f.Location.LocationEnd] = 0;
			}

			// The loop below iterates this copy because it writes counts into sortedBasesList, and
			// changing a SortedList while enumerating it throws.
			SortedList<int, int> keyList = new SortedList<int, int>(sortedBasesList);

			bool assigned = false;

			foreach(Bio.IO.GenBank.FeatureItem f in list)
			{
				assigned = false;
				foreach(KeyValuePair<int, int> r in keyList)
				{
					// The first point inside the feature is the first key at or after its start,
					// since the keys are sorted.
					if (!assigned)
					{
						if (f.Location.LocationStart <= r.Key && f.Location.LocationEnd >= r.Key)
						{
							sortedBasesList[r.Key] = sortedBasesList[r.Key] + 1;
							assigned = true;
						}
					}
					else
					{
						// Later keys are only larger, so counting stops at the first point past
						// the feature's end.
						if (f.Location.LocationEnd < r.Key)
							break;

						sortedBasesList[r.Key] = sortedBasesList[r.Key] + 1;
					}
				}
			}

			return sortedBasesList.Values.Max();
		}

		private void GetSequenceFeatures(int start, int end)
		{
			// Lays out the features that overlap the page into lanes. It also sets RowGapHeight
			// and NumberOfBasesPerLine for the current tile size.
			IEnumerable<Bio.IO.GenBank.FeatureItem> allFeatures = ((Bio.IO.GenBank.GenBankMetadata)CurrentSequence.Metadata["GenBank"]).Features.All;

			IEnumerable<Bio.IO.GenBank.FeatureItem> list = allFeatures.Where(f => f.Location.LocationStart <= end && f.Location.LocationEnd >= start && f.Key != "source").OrderBy(f => f.Location.LocationStart);

			this.MaxFeaturesDepth = this.GetMaxFeaturesDepth(this.CurrentSequence, start, end);

			// For example, 3 lanes at tile 16 give 3 * 17 + 16 = 67.
			this.RowGapHeight = this.MaxFeaturesDepth * (this.AnnotationHeight + this.AnnotationGapHeight) + this.RectangleDimension;

			// For example, a canvas width of 900 at tile 16 gives Ceiling(56.25) = 57, minus 1, so
			// 56 bases per line.
			NumberOfBasesPerLine = Convert.ToInt32(Math.Ceiling(this.mainCanvas.Width / this.RectangleDimension)) - 1;
			this.AnnotationLines = new List<Bio.IO.GenBank.FeatureItem>[MaxFeaturesDepth];
			// Gives each feature, in order of start, the first lane whose features it does not
			// overlap, so MaxFeaturesDepth lanes hold them all. "intersects" stays true while lane i
			// is free. A null lane is empty, so it accepts the feature at once.
			foreach (Bio.IO.GenBank.FeatureItem f in list)
			{
				for (int i = 0; i < MaxFeaturesDepth; i++)
				{
					bool intersects = true;

					if(this.AnnotationLines[i] == null)
						this.AnnotationLines[i] = new List<Bio.IO.GenBank.FeatureItem>();
					else
					{
						foreach (Bio.IO.GenBank.FeatureItem f1 in this.AnnotationLines[i])
						{
							// This is a closed-interval overlap test, so 10..20 and 20..30 clash
							// because they share base 20.
							if (f.Location.LocationEnd >= f1.Location.LocationStart && f.Location.LocationStart <= f1.Location.LocationEnd)
							{
								intersects = false;
								break;
							}
						}
					}

					if (intersects)
					{
						this.AnnotationLines[i].Add(f);
						break;
					}
				}
			}
		}

		/// <summary>
		/// The query is deferred, so the list box evaluates it against the feature collection
		/// whenever it enumerates.
		/// </summary>
		private void PopulateFeatureList(int start, int end)
		{
			IEnumerable<Bio.IO.GenBank.FeatureItem> list = ((Bio.IO.GenBank.GenBankMetadata)CurrentSequence.Metadata["GenBank"]).Features.All.Where(f => f.Location.LocationStart <= end && f.Location.LocationEnd >= start && f.Key != "source");
			this.lstSeqFeatures.ItemsSource = list;
		}

		/// <summary>
		/// Text that is not a number counts as 100, and the value is clamped to 20..200 and written
		/// back. RowGapHeight and NumberOfBasesPerLine depend on the tile size, so they are
		/// recomputed here, while the lanes stay as they are.
		/// </summary>
		private void txtZoom_KeyUp(object sender, KeyEventArgs e)
		{
			if (e.Key == Key.Return)
			{
				int percent;
				if (!int.TryParse(this.txtZoom.Text, out percent))
					percent = 100;
				
				if (percent > 200)
					percent = 200;
				
				if (percent < 20)
					percent = 20;
				
				this.txtZoom.Text = percent.ToString();
				

				if (this.SequenceData != null)
				{
					// For example, 50 % gives 8 and 33 % gives 528 / 100 = 5.
					this.RectangleDimension = RECT_DIMM * percent / 100;
					this.RowGapHeight = this.MaxFeaturesDepth * (this.AnnotationHeight + this.AnnotationGapHeight) + this.RectangleDimension;
					NumberOfBasesPerLine = Convert.ToInt32(Math.Ceiling(this.mainCanvas.Width / this.RectangleDimension)) - 1;

					this.Cursor = Cursors.Wait;
					this.RepaintCanvas(false, (this.currentPage - 1) * this.pageSize + 1, this.currentPage * this.pageSize);
					this.Cursor = Cursors.Arrow;
				}
			}
		}


		/// <summary>
		/// AnnotationSelected tells mainCanvas_MouseDown that a bar handled the click. mouseDownX
		/// and mouseDownY hold the last press position, used to tell a drag from a click.
		/// </summary>
		bool AnnotationSelected;
		double mouseDownX;
		double mouseDownY;
		private int totalPages;

		/// <summary>
		/// Snaps the pointer to a tile edge across and to a row band down; a band is one tile plus
		/// the row gap, covering the label strip, bases and lanes. For example, tile 16, gap 32 and
		/// pointer (37, 100) give a line at x 32 from 96 to 144.
		/// </summary>
		private void mainCanvas_MouseMove(object sender, MouseEventArgs e)
		{
			if (this.CurrentSequence == null)
				return;

			double x;
			double y;
			x = e.GetPosition(this.mainCanvas).X;
			y = e.GetPosition(this.mainCanvas).Y;

			if (e.LeftButton == MouseButtonState.Pressed)
			{
				SelectionEndMark.X1 = x - x % RectangleDimension;
				SelectionEndMark.Y1 = y - y % (RectangleDimension + RowGapHeight);
				SelectionEndMark.X2 = SelectionEndMark.X1;
				SelectionEndMark.Y2 = SelectionEndMark.Y1 + RectangleDimension + RowGapHeight;

				// Dragging back before the start mark, to an earlier band or to the left within
				// the same band, drops the selection.
				if (SelectionEndMark.Y1 < SelectionStartMark.Y1 || ((SelectionEndMark.Y1 == SelectionStartMark.Y1) && SelectionEndMark.X1 < SelectionStartMark.X1))
				{
					mainCanvas.Children.Remove(AreaBeforeSelection);
					mainCanvas.Children.Remove(AreaAfterSelection);
					mainCanvas.Children.Remove(SelectionStartMark);
					mainCanvas.Children.Remove(SelectionEndMark);

					SelectionMode = false;
					return;
				}

				// Shades everything after the end mark: the end band from the mark to the right
				// edge, then the full width below that band down to the canvas height minus one
				// tile.
				AreaAfterSelection.Points.Clear();
				AreaAfterSelection.Points.Add(new Point(x - x % RectangleDimension,
						                                   y - y % (RectangleDimension + RowGapHeight)));
				AreaAfterSelection.Points.Add(new Point(mainCanvas.Width,
														y - y % (RectangleDimension + RowGapHeight)));
				AreaAfterSelection.Points.Add(new Point(mainCanvas.Width,
														mainCanvas.Height - RectangleDimension));
				AreaAfterSelection.Points.Add(new Point(0,
														mainCanvas.Height - RectangleDimension));
				AreaAfterSelection.Points.Add(new Point(0,
														y - y % (RectangleDimension + RowGapHeight) + (RectangleDimension + RowGapHeight)));
				AreaAfterSelection.Points.Add(new Point(x - x % RectangleDimension,
														y - y % (RectangleDimension + RowGapHeight) + (RectangleDimension + RowGapHeight)));

				// The first move away from the press point adds the four selection visuals;
				// SelectionMode keeps this to once per drag.
				if (!SelectionMode && (x != mouseDownX || y != mouseDownY))
				{
					mainCanvas.Children.Add(SelectionStartMark);
					mainCanvas.Children.Add(AreaBeforeSelection);
					mainCanvas.Children.Add(SelectionEndMark);
					mainCanvas.Children.Add(AreaAfterSelection);
				
					SelectionMode = true;
					return;
				}
			}
			else
			{
				// With no button held, the red cursor follows the pointer.
				LocationCursor.X1 = x - x % RectangleDimension;
				LocationCursor.Y1 = y - y % (RectangleDimension + RowGapHeight);
				LocationCursor.X2 = LocationCursor.X1;
				LocationCursor.Y2 = LocationCursor.Y1 + RectangleDimension + RowGapHeight;
			}
		}

		/// <summary>
		/// A click without a drag removes the selection visuals. After a drag they stay, and
		/// btnAddAnnotation_Click reads them.
		/// </summary>
		private void mainCanvas_MouseUp(object sender, MouseButtonEventArgs e)
		{
			if (!SelectionMode)
			{
				mainCanvas.Children.Remove(AreaBeforeSelection);
				mainCanvas.Children.Remove(AreaAfterSelection);
				mainCanvas.Children.Remove(SelectionStartMark);
				mainCanvas.Children.Remove(SelectionEndMark);
			}

			SelectionMode = false;
		}

		/// <summary>
		/// Unless a bar just handled this click, any highlighted feature is cleared first. A left
		/// press then starts a new selection at the pointer.
		/// </summary>
		private void mainCanvas_MouseDown(object sender, MouseButtonEventArgs e)
		{
			if (!AnnotationSelected)
			{
				UnselectAnnotation();
				SelectedAnnotation = null;

				this.btnEditAnnotation.IsEnabled = false;
				this.btnDeleteAnnotation.IsEnabled = false;
			}

			if (e.RightButton == MouseButtonState.Pressed || this.CurrentSequence == null)
				return;

			// Any earlier selection is taken off the canvas before the new start is set.
			this.mainCanvas.Children.Remove(AreaBeforeSelection);
			this.mainCanvas.Children.Remove(AreaAfterSelection);
			this.mainCanvas.Children.Remove(SelectionStartMark);
			this.mainCanvas.Children.Remove(SelectionEndMark);

			double x;
			double y;
			x = e.GetPosition(this.mainCanvas).X;
			y = e.GetPosition(this.mainCanvas).Y;

			mouseDownX = x;
			mouseDownY = y;

			SelectionStartMark.X1 = x - x % RectangleDimension;
			SelectionStartMark.Y1 = y - y % (RectangleDimension + RowGapHeight);
			SelectionStartMark.X2 = SelectionStartMark.X1;
			SelectionStartMark.Y2 = SelectionStartMark.Y1 + RectangleDimension + RowGapHeight;

			// Shades everything before the start mark: the full width above the start band, plus
			// the part of that band left of the mark.
			AreaBeforeSelection.Points.Clear();
			AreaBeforeSelection.Points.Add(new Point(0,
													0));
			AreaBeforeSelection.Points.Add(new Point(mainCanvas.Width,
													0));
			AreaBeforeSelection.Points.Add(new Point(mainCanvas.Width,													
													y - y % (RectangleDimension + RowGapHeight)));
			AreaBeforeSelection.Points.Add(new Point(x - x % RectangleDimension,
													y - y % (RectangleDimension + RowGapHeight)));
			AreaBeforeSelection.Points.Add(new Point(x - x % RectangleDimension,
													y - y % (RectangleDimension + RowGapHeight) + (RectangleDimension + RowGapHeight)));
			AreaBeforeSelection.Points.Add(new Point(0,
													y - y % (RectangleDimension + RowGapHeight) + (RectangleDimension + RowGapHeight)));

			// Reset so the next plain canvas click will clear the highlight.
			this.AnnotationSelected = false;
		}

		/// <summary>
		/// Only restyles the last highlighted bars. SelectedRectangles is not cleared, so calling
		/// this again repeats the same restyle.
		/// </summary>
		private void UnselectAnnotation()
		{
			if (this.SelectedRectangles != null)
			{
				foreach (Rectangle rect in this.SelectedRectangles)
				{
					rect.StrokeThickness = 1;
					rect.Fill = new SolidColorBrush(Colors.LemonChiffon);
				}
			}
		}

		/// <summary>
		/// Reads IsChecked, so the same handler serves both states; the checkbox's DataContext is
		/// the feature item from the list. Showing re-adds the bars and labels, then moves the
		/// cursor to the end of the children so it stays on top.
		/// </summary>
		private void CheckBox_Checked(object sender, RoutedEventArgs e)
		{
			Bio.IO.GenBank.FeatureItem item = (sender as CheckBox).DataContext as Bio.IO.GenBank.FeatureItem;
			
			if ((sender as CheckBox).IsChecked.Value)
			{
				foreach (Rectangle rect in this.AnnotationRectanglesMap[item])
				{
					this.mainCanvas.Children.Add(rect);
					this.mainCanvas.Children.Add(this.RectangleTextBlockMap[rect]);
				}

				this.mainCanvas.Children.Remove(this.LocationCursor);
				this.mainCanvas.Children.Add(this.LocationCursor);
			}
			else
			{
				foreach (Rectangle rect in this.AnnotationRectanglesMap[item])
				{
					this.mainCanvas.Children.Remove(rect);
					this.mainCanvas.Children.Remove(this.RectangleTextBlockMap[rect]);
				}
			}
		}

		/// <summary>
		/// Opens the annotation editor over a disabled grid. A selection on the canvas supplies its
		/// start and end bases; otherwise 0 and 0 are passed.
		/// </summary>
		private void btnAddAnnotation_Click(object sender, RoutedEventArgs e)
		{
			this.addMode = true;

			this.mainGrid.IsEnabled = false;
			this.mainBorder.Visibility = System.Windows.Visibility.Visible;
			this.AnnotationMasterControl.Visibility = System.Windows.Visibility.Visible;

			if (this.mainCanvas.Children.Contains(SelectionStartMark))
			{
				// Converts the marks to base numbers: the bases of the pages before this one, then
				// row * bases per line + column. The start adds 1 to be 1-based. The end mark sits
				// at the left edge of the tile after the last selected base, so it needs no +1.
				// Example on page 1: 56 per line, tile 16, row band 48: a mark at (32, 48) is row 1,
				// column 2, giving 1 * 56 + 2 + 1 = 59; on page 2 of 1000 bases, 1059.
				int startValue = (this.currentPage - 1) * this.pageSize + Convert.ToInt32(this.SelectionStartMark.Y1) / (RectangleDimension + RowGapHeight) * NumberOfBasesPerLine + Convert.ToInt32(this.SelectionStartMark.X1) / RectangleDimension + 1;
				// The end mark lies on the left edge of the tile after the last selected base. For
				// example, page 1, 56 per line, tile 16, band 48: a mark at (96, 48) gives 56 + 6
				// = 62.
				int endValue = (this.currentPage - 1) * this.pageSize + Convert.ToInt32(this.SelectionEndMark.Y1) / (RectangleDimension + RowGapHeight) * NumberOfBasesPerLine + Convert.ToInt32(this.SelectionEndMark.X1) / RectangleDimension;

				this.AnnotationMasterControl.Initialize(this.addMode, this, startValue, endValue, this.CurrentSequence.Count, null);
			}
			else
				this.AnnotationMasterControl.Initialize(this.addMode, this, 0, 0, this.CurrentSequence.Count, null);
		}

		/// <summary>
		/// Read when the editor hides; null means there is nothing to apply.
		/// </summary>
		public Bio.IO.GenBank.FeatureItem CurrentFeatureItem { get; set; }
		
		/// <summary>
		/// Runs when the editor is hidden. It re-enables the grid, and if a feature item is set,
		/// add mode appends its standard form to the feature list. Either mode then repaints with a
		/// fresh lane layout, since lanes and row height may change.
		/// </summary>
		private void AnnotationMasterControl_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
		{
			if ((bool)e.NewValue == false)
			{
				this.mainGrid.IsEnabled = true;
				this.mainBorder.Visibility = System.Windows.Visibility.Collapsed;

				if (this.CurrentFeatureItem != null)
				{
					if (this.addMode)
						((Bio.IO.GenBank.GenBankMetadata)this.CurrentSequence.Metadata["GenBank"]).Features.All.Add(Bio.IO.GenBank.StandardFeatureMap.GetStandardFeatureItem(this.CurrentFeatureItem));


					this.Cursor = Cursors.Wait;
					this.RepaintCanvas(true, (this.currentPage - 1) * this.pageSize + 1, this.currentPage * this.pageSize);
					this.Cursor = Cursors.Arrow;
				}
			}
		}

		/// <summary>
		/// Clears nested panels first, then this panel. Only the nested collections change during
		/// the loop, so the enumeration stays valid.
		/// </summary>
		private void DeleteChildrenRecursive(Panel panel)
		{
			foreach (UIElement elem in panel.Children)
			{
				if (elem is Panel)
				{
					this.DeleteChildrenRecursive(elem as Panel);
				}
			}

			panel.Children.Clear();
		}

		/// <summary>
		/// The formatter writes CurrentSequence, whose metadata holds any features added, edited or
		/// deleted here.
		/// </summary>
		private void btnSaveSequence_Click(object sender, RoutedEventArgs e)
		{
			Microsoft.Win32.SaveFileDialog saveFileDialog = new Microsoft.Win32.SaveFileDialog() { RestoreDirectory = true };
			saveFileDialog.Filter = "Genbank File (*.gbk) | *.gbk";
			if (saveFileDialog.ShowDialog().Value)
			{
				Bio.IO.GenBank.GenBankFormatter formatter = new Bio.IO.GenBank.GenBankFormatter(saveFileDialog.FileName);
				formatter.Write(this.CurrentSequence);

				MessageBox.Show("Save Complete.", Properties.Resources.ApplicationName);
			}
		}

		/// <summary>
		/// true for add and false for edit. The visibility handler reads it after the editor
		/// closes, so the button that opened the editor decides whether a feature is appended.
		/// </summary>
		private bool addMode = true;

		/// <summary>
		/// Passes the selected feature and its current range to the editor.
		/// </summary>
		private void btnEditAnnotation_Click(object sender, RoutedEventArgs e)
		{
			this.addMode = false;

			this.mainGrid.IsEnabled = false;
			this.mainBorder.Visibility = System.Windows.Visibility.Visible;
			this.AnnotationMasterControl.Visibility = System.Windows.Visibility.Visible;

			this.AnnotationMasterControl.Initialize(this.addMode, this, this.SelectedAnnotation.Location.LocationStart, this.SelectedAnnotation.Location.LocationEnd, this.CurrentSequence.Count, this.SelectedAnnotation);
		}

		/// <summary>
		/// Removes the selected feature from the sequence's feature list, clears the selection and
		/// repaints with a fresh lane layout.
		/// </summary>
		private void btnDeleteAnnotation_Click(object sender, RoutedEventArgs e)
		{
			((Bio.IO.GenBank.GenBankMetadata)this.CurrentSequence.Metadata["GenBank"]).Features.All.Remove(this.SelectedAnnotation);
			this.SelectedAnnotation = null;
			this.btnEditAnnotation.IsEnabled = false;
			this.btnDeleteAnnotation.IsEnabled = false;

			this.Cursor = Cursors.Wait;
			this.RepaintCanvas(true, (this.currentPage - 1) * this.pageSize + 1, this.currentPage * this.pageSize);
			this.Cursor = Cursors.Arrow;
		}

		/// <summary>
		/// Pages count from 1, and page p covers bases (p - 1) * pageSize + 1 to p * pageSize. For
		/// example, page 3 at 1000 covers 2001..3000.
		/// </summary>
		private int currentPage = 1;
		private int pageSize = 1000;

		/// <summary>
		/// Text that is not a number is ignored and left in the box; otherwise the page is clamped
		/// to 1..totalPages and shown.
		/// </summary>
		private void txtPage_KeyUp(object sender, KeyEventArgs e)
		{
			if (e.Key == Key.Return)
			{
				int newPage;
				if (!int.TryParse(this.txtPage.Text, out newPage))
				{
					return;
				}

				// The upper clamp comes first, so a totalPages of 0 still ends at page 1.
				if (newPage > this.totalPages)
					newPage = this.totalPages;

				if (newPage < 1)
					newPage = 1;

				this.txtPage.Text = newPage.ToString();
				this.currentPage = newPage;

				this.RepaintCanvas(true, (this.currentPage - 1) * this.pageSize + 1, this.currentPage * this.pageSize);
				this.ResetPageLinks();
			}
		}

		/// <summary>
		/// Acts on the hyperlink's first run of text: "&lt;&lt;", "&lt;", "&gt;" or "&gt;&gt;".
		/// Anything else returns with nothing changed. The page stays in range only because
		/// ResetPageLinks disables the links that would leave it.
		/// </summary>
		private void Navigation_Click(object sender, RoutedEventArgs e)
		{
			string content = (((Hyperlink)sender).Inlines.FirstInline as Run).Text;
			
			switch (content)
			{
				case "<<":
					this.currentPage = 1;
					break;
				case "<":
					this.currentPage--;
					break;
				case ">":
					this.currentPage++;
					break;
				case ">>":
					this.currentPage = this.totalPages;
					break;
				default:
					return;
			}

			this.txtPage.Text = this.currentPage.ToString();
			this.RepaintCanvas(true, (this.currentPage - 1) * this.pageSize + 1, this.currentPage * this.pageSize);
			this.ResetPageLinks();
		}

		/// <summary>
		/// With a single page, all four links are disabled.
		/// </summary>
		private void ResetPageLinks()
		{
			if (this.currentPage == 1)
			{
				this.hlFirst.IsEnabled = false;
				this.hlPrev.IsEnabled = false;
			}
			else
			{
				this.hlFirst.IsEnabled = true;
				this.hlPrev.IsEnabled = true;
			}

			if (this.currentPage == this.totalPages)
			{
				this.hlNext.IsEnabled = false;
				this.hlLast.IsEnabled = false;
			}
			else
			{
				this.hlNext.IsEnabled = true;
				this.hlLast.IsEnabled = true;
			}
		}

		/// <summary>
		/// Text that is not a number is ignored. Otherwise the size is clamped to 100..10000, the
		/// pages are recounted and the view returns to page 1. For example, 2500 bases at 300 give
		/// (2500 + 299) / 300 = 9 pages.
		/// </summary>
		private void txtPageSize_KeyUp(object sender, KeyEventArgs e)
		{
			if (e.Key == Key.Return)
			{
				int newPageSize;
				if (!int.TryParse(this.txtPageSize.Text, out newPageSize))
				{
					return;
				}

				if (newPageSize > 10000)
					newPageSize = 10000;

				if (newPageSize < 100)
					newPageSize = 100;

				this.txtPageSize.Text = newPageSize.ToString();
				this.pageSize = newPageSize;

				this.totalPages = (this.SequenceData.Length + this.pageSize - 1) / this.pageSize;
				this.tbTotalPages.Text = this.totalPages.ToString();
				
				this.currentPage = 1;
				this.txtPage.Text = this.currentPage.ToString();

				this.RepaintCanvas(true, 1, this.pageSize);
				this.ResetPageLinks();
			}
		}
	}
}
