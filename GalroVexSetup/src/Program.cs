/*
 * Runs a small Windows Forms installer. Main decodes settings from an embedded Base64 JSON string,
 * deserializes them into Settings and opens SetupForm with them. The form shows the name, version
 * and welcome text, pre-fills an install folder and lets the user browse for another. Install
 * extracts the embedded Payload.zip resource into that folder on a worker thread and rejects any
 * entry that would land outside it. On success it reports and closes the form; on failure it
 * reports the error and re-enables the button.
 */
using System.Drawing;
using System.IO.Compression;
using System.Reflection;
using System.Text.Json;
using System.Text.Json.Serialization;

/// <summary>
/// Each value defaults to an empty string, so a key absent from the JSON leaves an empty value
/// rather than null.
/// </summary>
public sealed class Settings
{
    public string AppName { get; set; } = "";
    public string Version { get; set; } = "";
    public string SuggestedInstallFolder { get; set; } = "";
    public string WelcomeMessage { get; set; } = "";
}

static class Program
{
    [STAThread]
    static void Main()
    {
        var settingsJson = System.Text.Encoding.UTF8.GetString(
    Convert.FromBase64String("eyJBcHBOYW1lIjoiR2Fscm9WZXgiLCJWZXJzaW9uIjoiMS4wLjAiLCJTdWdnZXN0ZWRJbnN0YWxsRm9sZGVyIjoiJUhPTUUlL0dhbHJvVmV4IiwiV2VsY29tZU1lc3NhZ2UiOiJUaGlzIHdpbGwgaW5zdGFsbCBHYWxyb1ZleCwgdGhlIHJlcGVydG9yeSBhbmQgY2FzZS10YWtpbmcgcHJvZ3JhbSBmb3IgaG9tZW9wYXRocywgaW50byB0aGUgZm9sZGVyIGJlbG93LiJ9"));

        // The result is passed on with the null-forgiving operator, so a null result would surface
        // as an exception in the SetupForm constructor when it reads AppName.
        var s = System.Text.Json.JsonSerializer.Deserialize<Settings>(settingsJson);
        // Text rendering defaults must be set before any window is created, which is why this runs
        // before the form is constructed.
        ApplicationConfiguration.Initialize();
        Application.Run(new SetupForm(s!));
    }
}

public sealed class SetupForm : Form
{
    private readonly Settings s;
    /// <summary>
    /// These controls are fields because Build places them and Install reads the folder and toggles
    /// the others.
    /// </summary>
    private readonly TextBox folder = new() { Dock = DockStyle.Fill };
    private readonly Button install = new() { Text = "Install", Width = 160, Height = 46 };
    /// <summary>
    /// Marquee style animates without a value, since extraction reports no per-file progress; it
    /// stays hidden until Install starts.
    /// </summary>
    private readonly ProgressBar progress = new() { Dock = DockStyle.Fill, Style = ProgressBarStyle.Marquee, Visible = false };
    private readonly Label status = new() { AutoSize = true, ForeColor = Color.DimGray};

    public SetupForm(Settings settings)
    {
        s = settings;
        Text = s.AppName + " Setup";
        StartPosition = FormStartPosition.CenterScreen;
        ClientSize = new Size(840, 570);
        MinimumSize = new Size(780, 530);
        BackColor = Color.FromArgb(248, 249, 253);
        Font = new Font("Segoe UI", 10f);
        AutoScaleMode = AutoScaleMode.Dpi;
        Build();
        // Expand env vars now. Saving forces "%ProgramFiles%\X" to be literal "%ProgramFiles%" string and then it doesn't find the installation location.
        folder.Text = Environment.ExpandEnvironmentVariables(s.SuggestedInstallFolder);
    }

    /// <summary>
    /// Lays out a dark header and a two-column table body below it. The header holds the name, the
    /// version and a right-docked image. The body holds the welcome text, a label, the folder box
    /// with Browse, the progress bar, and a row with Install, status and logo.
    /// </summary>
    private void Build()
    {
        var header = new Panel { Dock = DockStyle.Top, Height = 175, BackColor = Color.FromArgb(36, 39, 82) };
        header.Controls.Add(new Label
        {
            Text = s.AppName,
            Location = new Point(46, 25),
            Size = new Size(360, 60),
            AutoEllipsis = true,
            ForeColor = Color.White,
            Font = new Font("Segoe UI Semibold", 23f)
        });
        header.Controls.Add(new Label
        {
            Text = "Version " + s.Version,
            Location = new Point(48, 100),
            Size = new Size(360, 36),
            AutoEllipsis = true,
            ForeColor = Color.FromArgb(215, 220, 246),
            Font = new Font("Segoe UI", 11f)
        });
        var visionIdentity = new PictureBox
        {
            Dock = DockStyle.Right,
            Width = 410,
            BackColor = Color.FromArgb(36, 39, 82),
            SizeMode = PictureBoxSizeMode.Zoom,
            Image = LoadImage("VisionIdentity.png", true)
        };
        header.Controls.Add(visionIdentity);

        var body = new TableLayoutPanel
        {
            Dock = DockStyle.Fill,
            Padding = new Padding(46, 26, 46, 22),
            ColumnCount = 2,
            RowCount = 5
        };
        // Column 0 takes the remaining width and column 1 is a fixed 130 for Browse. Rows 0 to 3
        // have fixed heights and row 4 takes what remains, so only the button row grows on resize.
        body.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
        body.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 130));
        body.RowStyles.Add(new RowStyle(SizeType.Absolute, 82));
        body.RowStyles.Add(new RowStyle(SizeType.Absolute, 36));
        body.RowStyles.Add(new RowStyle(SizeType.Absolute, 50));
        body.RowStyles.Add(new RowStyle(SizeType.Absolute, 32));
        body.RowStyles.Add(new RowStyle(SizeType.Percent, 100));

        var welcome = new Label
        {
            Text = s.WelcomeMessage,
            Dock = DockStyle.Fill,
            Font = new Font("Segoe UI", 10f),
            Padding = new Padding(0, 0, 10, 0)
        };

        body.Controls.Add(welcome, 0, 0);
        body.SetColumnSpan(welcome, 2);
        var location = new Label
        {
            Text = "Install location",
            Dock = DockStyle.Fill,
            TextAlign = ContentAlignment.MiddleLeft,
            Font = new Font("Segoe UI Semibold", 10f)
        };

        body.Controls.Add(location, 0, 1);
        body.SetColumnSpan(location, 2);
        folder.Margin = new Padding(0, 3, 8, 5);
        body.Controls.Add(folder, 0, 2);

        var browse = new Button { Text = "Browse...", Dock = DockStyle.Fill, FlatStyle = FlatStyle.System, Margin = new Padding(0, 3, 0, 5) };
        browse.Click += (_, _) =>
        {
            // The dialog starts in the typed folder if it exists, else in its parent if that
            // exists, else on the desktop. For example, a not-yet-created C:\Apps\New starts the
            // dialog in C:\Apps.
            var start = Directory.Exists(folder.Text)
            ? folder.Text
            : Directory.Exists(Path.GetDirectoryName(folder.Text))
            ? Path.GetDirectoryName(folder.Text)
            : Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory);

            using var d = new FolderBrowserDialog();
            d.SelectedPath = start;
            d.Description = "Choose installation folder";
            if (d.ShowDialog(this) == DialogResult.OK)
            {
                folder.Text = d.SelectedPath;
            }
        };

        body.Controls.Add(browse, 1, 2);
        body.Controls.Add(progress, 0, 3);
        body.SetColumnSpan(progress, 2);
        var buttonRow = new Panel { Dock = DockStyle.Fill };

        install.Location = new Point(0, 16);
        install.BackColor = Color.FromArgb(79, 70, 229);
        install.ForeColor = Color.White;
        install.FlatStyle = FlatStyle.Flat;
        install.FlatAppearance.BorderSize = 0;
        install.Font = new Font("Segoe UI Semibold", 10f);
        // The async handler leaves the UI thread free while Install awaits extraction; Install
        // catches its own failures.
        install.Click += async (_, _) => await Install();

        status.Location = new Point(0, 70);
        var logo = new PictureBox
        {
            Dock = DockStyle.Right,
            Width = 180,
            Padding = new Padding(5, 15, 0, 10),
            SizeMode = PictureBoxSizeMode.Zoom,
            Image = LoadImage("DralezaLogo.jpg", false)
        };

        buttonRow.Controls.Add(logo);
        buttonRow.Controls.Add(install);
        buttonRow.Controls.Add(status);
        body.Controls.Add(buttonRow, 0, 4);
        body.SetColumnSpan(buttonRow, 2);
        // Docking is laid out from the last-added control back, so the header takes its strip at
        // the top first and body fills what is left.
        Controls.Add(body);
        Controls.Add(header);
    }

    /// <summary>
    /// Reads a named manifest resource into a Bitmap that no longer depends on the stream, and
    /// throws when the resource is absent. With transparent set, pure white pixels become
    /// transparent so the image blends with the dark header.
    /// </summary>
    private static Image LoadImage(string name, bool transparent)
    {
        using var stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(name)
            ?? throw new InvalidOperationException("Missing installer image: " + name);

        // A Bitmap made from a stream needs the stream for its whole life, so a copy is returned.
        using var loaded = new Bitmap(stream);
        var image = new Bitmap(loaded);

        if (transparent)
        {
            image.MakeTransparent(Color.White);
        }

        return image;
    }

    /// <summary>
    /// Validates the folder, asks before writing into a non-empty folder, then extracts off the UI
    /// thread. The code after the await resumes on the UI thread, so controls are updated directly.
    /// </summary>
    private async Task Install()
    {
        if (string.IsNullOrWhiteSpace(folder.Text))
        {
            MessageBox.Show("Choose an installation folder first.");
            return;
        }

        // A missing or empty folder proceeds without a prompt; only a folder with at least one
        // entry needs a Yes.
        if (Directory.Exists(folder.Text)
            && Directory.EnumerateFileSystemEntries(folder.Text).Any()
            && MessageBox.Show(
                "This will install this upgrade into your existing folder. " +
                "Existing files with the same name will be replaced.\n\nContinue?",
                s.AppName, MessageBoxButtons.YesNo, MessageBoxIcon.Information) != DialogResult.Yes)
            return;

        install.Enabled = false;
        progress.Visible = true;
        status.Text = "Installing files...";

        // The text is copied before Task.Run so the worker never reads the TextBox, which belongs
        // to the UI thread.
        var target = folder.Text;
        try
        {
            await Task.Run(() =>
            {
                Directory.CreateDirectory(target);

                // A missing Payload.zip resource would make the ZipArchive constructor throw, and
                // the catch below would report it.
                using var stream = Assembly.GetExecutingAssembly().GetManifestResourceStream("Payload.zip")!;
                using var zip = new ZipArchive(stream);

                // Appending the separator keeps the prefix test strict: against root C:\App\ a
                // path C:\AppData\x fails, though it would pass against C:\App.
                var root = Path.GetFullPath(target);
                if (!root.EndsWith(Path.DirectorySeparatorChar.ToString()) && !root.EndsWith(Path.AltDirectorySeparatorChar.ToString()))
                    root += Path.DirectorySeparatorChar;

                foreach (var entry in zip.Entries)
                {
                    // Entries with .. segments or rooted names resolve outside root and throw
                    // before they are written. Entries already extracted stay on disk. The
                    // comparison ignores case, as Windows paths do.
                    var destination = Path.GetFullPath(Path.Combine(target, entry.FullName));
                    if (!destination.StartsWith(root,
                        StringComparison.OrdinalIgnoreCase))
                        throw new InvalidOperationException("Invalid file in installer.");

                    // An entry with an empty Name is a directory entry; file entries get their
                    // parent folder created and overwrite any existing file.
                    if (string.IsNullOrEmpty(entry.Name))
                        Directory.CreateDirectory(destination);
                    else
                    {
                        Directory.CreateDirectory(Path.GetDirectoryName(destination)!);
                        entry.ExtractToFile(destination, true);
                    }
                }
            });
            progress.Visible = false;
            status.Text = "Installation complete.";
            // For example, Version "v2.1 upgrade" trims to itself, loses the v to give "2.1
            // upgrade", then loses "upgrade" and trims to "2.1". The message then re-adds "v" and
            // "upgrade" itself.
            var displayVersion = s.Version.Trim();

            // Remove leading v
            if (displayVersion.StartsWith("v", StringComparison.OrdinalIgnoreCase))
                displayVersion = displayVersion.Substring(1).Trim();

            // Remove trailing "upgrade"
            if (displayVersion.EndsWith("upgrade", StringComparison.OrdinalIgnoreCase))
                displayVersion = displayVersion.Substring(0, displayVersion.Length - 7).Trim();

            MessageBox.Show(
                s.AppName + " v" + displayVersion + " upgrade has been installed",
                "Installation complete",
                MessageBoxButtons.OK,
                MessageBoxIcon.Information);
            // Closing the only form ends Application.Run in Main, which exits the installer.
            Close();
        }
        catch (Exception ex)
        {
            // Re-enabling the button lets the user retry, possibly with another folder.
            progress.Visible = false;
            install.Enabled = true;
            status.Text = "Installation failed.";
            MessageBox.Show(ex.Message, "Installation failed", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }
}

/// <summary>
/// Main calls this before creating any control, so every control picks up the two application-wide
/// settings.
/// </summary>
internal static class ApplicationConfiguration
{
    public static void Initialize()
    {
        Application.EnableVisualStyles();
        Application.SetCompatibleTextRenderingDefault(false);
    }
}
