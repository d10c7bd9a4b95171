// Example for the PowerPoint stand-in: it plays PowerPoint and its user. It loads the NordeDor add-in,
// opens a .pptx (the one given, or a two-slide deck it writes), clicks "Open in NordeDor", then
// "Insert poll" and steps through the poll dialog, dismissing message boxes, and prints what happened.
// Run: MONO_IOMAP=all xvfb-run -a mono bin/PowerPointExample.exe [deck.pptx]
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DocumentFormat.OpenXml.Packaging;
using Microsoft.Office.Interop.PowerPoint;
using Application = Microsoft.Office.Interop.PowerPoint.Application;
using WinForms = System.Windows.Forms.Application;
using Microsoft.Office.Tools;
using Microsoft.Office.Tools.Ribbon;
using A = DocumentFormat.OpenXml.Drawing;
using P = DocumentFormat.OpenXml.Presentation;

static class Program
{
    static Application app;
    static AddInBase addIn;
    static string notebook;
    static int step, waited;

    [STAThread]
    static int Main(string[] args)
    {
        string temp = Path.Combine(Path.GetTempPath(), "pptexample");
        Directory.CreateDirectory(temp);
        foreach (var v in new[] { "TMP", "TEMP" }) Environment.SetEnvironmentVariable(v, temp);
        string deck = args.Length > 0 ? Path.GetFullPath(args[0]) : WriteDeck(Path.Combine(temp, "example.pptx"));
        notebook = Path.Combine(temp, "NordeDor", Path.GetFileNameWithoutExtension(deck) + ".dyn");
        File.Delete(notebook);

        var window = new Form { Text = "PowerPoint (stand-in)" };
        ApplicationClass.MainWindowHandle = window.Handle;
        app = new Application();
        addIn = (AddInBase)Activator.CreateInstance(Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NordeDor.PowerPointAddin.dll"))
            .GetTypes().First(t => t.IsSubclassOf(typeof(AddInBase))));
        addIn.Load(app);
        app.Presentations.Open(deck);
        Console.WriteLine("Opened {0}: {1} slides", deck, app.ActivePresentation.Slides.Count);

        // One timer plays the user in dialogs; a timer does not tick again while its own handler waits on a dialog.
        var user = new Timer { Interval = 300 };
        user.Tick += (s, e) => AnswerDialogs(window);
        var steps = new Timer { Interval = 300 };
        steps.Tick += (s, e) => Tick(window);
        window.Shown += (s, e) => { user.Start(); steps.Start(); };
        WinForms.Run(window);
        return step == 99 ? 0 : 1;
    }

    static void AnswerDialogs(Form window)
    {
        foreach (Form f in WinForms.OpenForms.Cast<Form>().ToList())
        {
            if (f.GetType().Name == "frmPowerPointPolling") DrivePollDialog(f);
            else if (f != window && f.GetType().Name != "frmProgress")
            {
                Console.WriteLine("Message box closed: {0}", f.Text);
                f.BeginInvoke((Action)f.Close);
            }
        }
    }

    static void Tick(Form window)
    {
        if (step == 0) { step = 1; Click("btnOpenInNordeDor"); }
        // The conversion is over when the notebook is written and its progress and message windows are gone.
        else if (step == 1 && ((File.Exists(notebook) && WinForms.OpenForms.Count == 1) || ++waited > 200))
        {
            Console.WriteLine(File.Exists(notebook) ? "Notebook written: " + notebook : "No notebook written");
            step = 2;
            Click("btnAddDyKPoll");
            foreach (Shape shape in ((Slide)app.ActiveWindow.View.Slide).Shapes)
                Console.WriteLine("Shape {0}: NordeDorType={1} NordeDorData={2}", shape.Name, shape.Tags["NordeDorType"], shape.Tags["NordeDorData"]);
            step = 99;
            window.Close();
        }
    }

    /// <summary>The user's part in the poll dialog: tick multiple choice when offered, then Next until the poll is inserted.</summary>
    static void DrivePollDialog(Form dialog)
    {
        var multipleChoice = dialog.Controls.Find("cbxMultChoice", true).OfType<CheckBox>().FirstOrDefault();
        if (multipleChoice != null && !multipleChoice.Checked) multipleChoice.Checked = true;
        var next = dialog.Controls.Find("btnNext", true).OfType<Button>().FirstOrDefault();
        if (next != null && next.Enabled) next.PerformClick();
    }

    static void Click(string name)
    {
        var button = addIn.Ribbons.OfType<RibbonBase>().SelectMany(r => r.Tabs).SelectMany(t => t.Groups).SelectMany(g => g.Items)
            .OfType<RibbonButtonImpl>().First(b => b.Name == name);
        Console.WriteLine("Click: {0}", button.Label);
        button.PerformClick();
    }

    static string WriteDeck(string path)
    {
        using (var doc = PresentationDocument.Create(path, DocumentFormat.OpenXml.PresentationDocumentType.Presentation))
        {
            var part = doc.AddPresentationPart();
            part.Presentation = new P.Presentation(new P.SlideIdList(), new P.SlideSize { Cx = 9144000, Cy = 6858000 });
            uint id = 256;
            foreach (var text in new[] { "Photosynthesis", "Light + water + CO2 -> sugar + O2" })
            {
                var slide = part.AddNewPart<SlidePart>();
                slide.Slide = new P.Slide(new P.CommonSlideData(new P.ShapeTree(
                    new P.NonVisualGroupShapeProperties(new P.NonVisualDrawingProperties { Id = 1, Name = "" }, new P.NonVisualGroupShapeDrawingProperties(), new P.ApplicationNonVisualDrawingProperties()),
                    new P.GroupShapeProperties(),
                    new P.Shape(new P.NonVisualShapeProperties(new P.NonVisualDrawingProperties { Id = 2, Name = "Title" }, new P.NonVisualShapeDrawingProperties(), new P.ApplicationNonVisualDrawingProperties()),
                        new P.ShapeProperties(new A.Transform2D(new A.Offset { X = 457200, Y = 2286000 }, new A.Extents { Cx = 8229600, Cy = 1143000 })),
                        new P.TextBody(new A.BodyProperties(), new A.Paragraph(new A.Run(new A.RunProperties { FontSize = 4000 }, new A.Text(text))))))));
                part.Presentation.SlideIdList.Append(new P.SlideId { Id = id++, RelationshipId = part.GetIdOfPart(slide) });
            }
        }
        return path;
    }
}
