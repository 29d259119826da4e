/*
 * Lets the user pick image files, runs Windows OCR on them and shows the recognised text, and
 * fills Excel cells with OCR results in batch. Every OCR path converts a file the same way:
 * LoadImage turns it into a WPF BitmapSource, RecognizeAsync re-encodes that as BMP bytes, and
 * LoadImageFromByteArrayAsync decodes the bytes into a SoftwareBitmap for the shared OcrEngine.
 * The engine is created once in the constructor, and the buttons that start OCR are disabled when
 * it can't be created. The two batch handlers walk a Q###\Seito###.jpg folder layout and put one
 * result per cell, with the question index as the column and the image index as the row.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media.Imaging;
using System.Drawing;
using Microsoft.Win32;
using Excel = Microsoft.Office.Interop.Excel;
using System.IO;
using System.Runtime.InteropServices;
using System.Security;
using Windows.Media.Ocr;
using BitmapFrame = System.Windows.Media.Imaging.BitmapFrame;
using BitmapDecoder = Windows.Graphics.Imaging.BitmapDecoder;
using Windows.Graphics.Imaging;

namespace WINOCR
{
    /// <summary>
    /// MainWindow.xaml の相互作用ロジック
    /// </summary>
    public partial class MainWindow : Window
    {
        /// <summary>
        /// 任意の Bitmap の GetHbitmap() で作成されたビットマップへのハンドルを解放する
        /// </summary>
        /// <param name="hObject"></param>
        /// <returns></returns>
        [DllImport("gdi32.dll")]
        public static extern bool DeleteObject(IntPtr hObject);

        // OCR 用の OcrEngine オブジェクト
        private OcrEngine engine;
      
        /// <summary>
        /// コンストラクタ。
        /// </summary>
        public MainWindow()
        {
            // Must run before the named controls below are used, because it creates them from the
            // XAML.
            InitializeComponent();
            // ユーザのプロファイルから使用する OCR 処理言語のリストを生成
            // 通常、日本語 OS の場合は日本語と英語の OCR エンジンが使用可能です
            // Returns null when no user profile language has OCR support.
            this.engine = OcrEngine.TryCreateFromUserProfileLanguages();
            // A null engine would make RecognizeAsync fail, so all three OCR-starting buttons are
            // disabled instead.
            if (this.engine == null)
            {
                MessageBox.Show("(=^・^=)：OCRを使える言語が入っていないにゃ！！");
                // Chained assignment: all three IsEnabled properties get false.
                this.BtnSelect.IsEnabled = this.buttonTora.IsEnabled = this.button.IsEnabled = false;
            }
            // Collapsed whether or not an engine exists, so only BtnSelect and buttonTora remain
            // on screen.
            this.button.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// 「選択」ボタンが押されたときに呼び出されるイベントハンドラ。
        /// 指定された画像ファイルを読み込み、OCR を実行する
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private async void BtnSelect_Click(object sender, RoutedEventArgs e)
        {
            // 指定の画像ファイルを読み込む
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Filter = "画像ファイル (*.bmp, *.jpg, *.jpeg, *.png, *.gif)|*.bmp; *.jpg; *.jpeg; *.png; *.gif|全てのファイル (*.*)|*.*";
            // ShowDialog returns bool?, so cancelling (false) and any null result both end the
            // handler with nothing changed.
            if (dlg.ShowDialog() != true)
            {
                return;
            }
            
            // buttonTora later derives its image folder from this path, so the selected image must
            // sit inside a Q### folder.
            this.TxtPath.Text = dlg.FileName;
            this.ImgPicture.Source = LoadImage(dlg.FileName);
            // OCR を実行する
            this.TxtText.Text = await RecognizeAsync((BitmapSource)this.ImgPicture.Source);
        }

        /// <summary>
        /// Same load-and-recognise steps as BtnSelect_Click, but for a path given by the caller.
        /// </summary>
        private async void CatOCR(string Fpath,int Fnum)
        {
            // 指定の画像ファイルを読み込む
            this.ImgPicture.Source = LoadImage(Fpath);
            // OCR を実行する
            this.TxtText.Text = await RecognizeAsync((BitmapSource)this.ImgPicture.Source);

        }

        
        private static BitmapSource LoadImage(string path)
        {
            // The file stays open only inside this using, so it is released before the method
            // returns and the image keeps no link to it.
            using (Bitmap bmp1 = new Bitmap(path))
            {
                // 画像をコピー
                using (Bitmap bmp2 = new Bitmap(bmp1.Width, bmp1.Height))
                using (Graphics g = Graphics.FromImage(bmp2))
                {
                    // The explicit width and height keep the copy at the source's pixel size even
                    // when its DPI differs.
                    g.DrawImage(bmp1, 0, 0, bmp1.Width, bmp1.Height);
                    // GetHbitmap creates a GDI handle that the caller owns, so it has to be
                    // released with DeleteObject.
                    IntPtr hbitmap = bmp2.GetHbitmap();
                    BitmapSource image = System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(
                        hbitmap,
                        IntPtr.Zero,
                        Int32Rect.Empty,
                        BitmapSizeOptions.FromWidthAndHeight(bmp1.Width, bmp1.Height));
                    // Safe to delete here because CreateBitmapSourceFromHBitmap has already copied
                    // the pixels into the returned BitmapSource.
                    DeleteObject(hbitmap);
                    return image;
                }
            }
        }

        /// <summary>
        /// 指定された画像の OCR を実行するメソッド
        /// </summary>
        /// <param name="bitmapSource"></param>
        /// <returns></returns>
        private async Task<string> RecognizeAsync(BitmapSource bitmapSource)
        {
            // BitmapSource から SoftwareBitmap への変換を行う
            BmpBitmapEncoder encoder = new BmpBitmapEncoder();
            // BMP encoding into memory is the bridge from the WPF image type to bytes that the
            // WinRT decoder can read.
            encoder.Frames.Add(BitmapFrame.Create(bitmapSource));
            using (MemoryStream memoryStream = new MemoryStream())
            {
                encoder.Save(memoryStream);
                using (SoftwareBitmap softwareBitmap = await LoadImageFromByteArrayAsync(memoryStream.ToArray()))
                {
                    // OCR を実行する
                    var ocrResult = await this.engine.RecognizeAsync(softwareBitmap);
                    // 認識したテキストを改行で連結して返却する
                    var list = new List<string>();
                    // Lines are joined with "\n"; an image with no recognised lines gives an empty
                    // string.
                    ocrResult.Lines.ToList().ForEach(l => list.Add(l.Text));
                    return string.Join("\n", list);
                }
            }
        }

        /// <summary>
        /// バイト配列から SoftwareBitmap に変換する
        /// </summary>
        /// <param name="byteArray"></param>
        /// <returns></returns>
        private static async Task<SoftwareBitmap> LoadImageFromByteArrayAsync(byte[] byteArray)
        {
            using (Windows.Storage.Streams.InMemoryRandomAccessStream ras = new Windows.Storage.Streams.InMemoryRandomAccessStream())
            {
                using (Windows.Storage.Streams.IOutputStream ostream = ras.GetOutputStreamAt(0))
                using (Windows.Storage.Streams.DataWriter dw = new Windows.Storage.Streams.DataWriter(ostream))
                {
                    dw.WriteBytes(byteArray);
                    await dw.StoreAsync();
                    // FlushAsync reports false when the data did not reach the stream, and
                    // decoding would then work on incomplete bytes.
                    if (!await ostream.FlushAsync())
                    {
                        throw new InvalidOperationException();
                    }
                }

                BitmapDecoder decoder = await BitmapDecoder.CreateAsync(ras);
                // Decoded as 8-bit BGRA with premultiplied alpha, the pixel format handed to the
                // OCR engine.
                return await decoder.GetSoftwareBitmapAsync(BitmapPixelFormat.Bgra8, BitmapAlphaMode.Premultiplied);
            }
        }

        private async void button_Click(object sender, RoutedEventArgs e)
        {
            
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Title = "SaitenFighterTora.xlsmを開く";
            if (dlg.ShowDialog() != true)
            {
                return;
            }

            this.TxtPath.Text = dlg.FileName;

            // Starts Excel through COM from its class ID and shows the window, so the user can
            // watch cells being filled.
            Excel.Application application = (Excel.Application)System.Activator.CreateInstance(Marshal.GetTypeFromCLSID(new Guid("00024500-0000-0000-C000-000000000046")));
            Excel.Workbook wb = application.Workbooks.Open(TxtPath.Text);
            application.Visible = true;
            //入力欄を開く；左側の値は問題
            //Q数
            string NumOfMondai = wb.Sheets["データ入力欄"].Cells[2, 3].Text;
            //Q分類数
            string NumOfTouan = wb.Sheets["データ入力欄"].Cells[2, 15].Text;

            //切り取った画像のパスを保管
            string Dpath = TxtPath.Text.Substring(0, TxtPath.Text.LastIndexOf("\\") + 1);
            string Qpath;
            
            try
            {
                // Counts come from cell text and are parsed on every pass; non-numeric text throws
                // and ends in the catch. Example: workbook C:\w\Tora.xlsm gives folder C:\w\, and
                // q=2, s=5 reads C:\w\Q002\Seito005.jpg and writes row 6, column 3 of "猫の手".
                for (int q = 0; q < int.Parse(NumOfMondai); q++)
                {
                    Qpath = Dpath + "Q" + q.ToString("000") + "\\Seito";
                    for (int s = 0; s < int.Parse(NumOfTouan); s++)
                    {
                        this.ImgPicture.Source = LoadImage(Qpath + s.ToString("000") + ".jpg");
                        // OCR を実行する
                        this.TxtText.Text = await RecognizeAsync((BitmapSource)this.ImgPicture.Source);

                        //書き込み
                        wb.Sheets["猫の手"].Cells[s + 1, q + 1].Value = TxtText.Text;
                    }
                }
                // Filling the sheet is only the first step; the message asks the user to run the
                // workbook's macro next.
                MessageBox.Show("(=^・^=)：SaitenFighterTora.xlsmのマクロ「猫の手を借りる」を実行するにゃ！！", "猫の手");
             }
            catch (Exception ex)
            {
                // Any failure stops the loop; cells already written stay in the open workbook.
                MessageBox.Show("(=^・^=)：途中で止まったにゃ！！\n" + ex.Message, "猫の手");
                return;
            }
        }

        private async void buttonTora_Click(object sender, RoutedEventArgs e)
        {
            //入力欄を開く；左側の値は問題
            //Q数
            string NumOfMondai = textBoxWaku.Text;
            //Q分類数
            string NumOfTouan = textBoxYoushi.Text;
            // Only empty text is rejected here; other non-numeric text fails later in int.Parse
            // and is reported by the catch.
            if (NumOfMondai == "")
            {
                MessageBox.Show("(=^・^=)：切り取り枠数を教えてほしいにゃ！！" );
                return;
            }else if(NumOfTouan == "")
            {
                MessageBox.Show("(=^・^=)：用紙の枠数を教えてほしいにゃ！！");
                return;
            }

            //Excelを落とした状態で実行 

            Excel.Application excel = new Excel.Application();
            Excel.Workbook wb;
            //新規作成
            wb = excel.Workbooks.Add();
            excel.Visible = true;
            //切り取った画像のパスを保管
            string Dpath = Path.GetDirectoryName(Path.GetDirectoryName(TxtPath.Text)) + "\\";
            string Qpath;
            // The folder is two levels above the selected image. Example:
            // C:\scan\Q000\Seito000.jpg gives C:\scan\, and q=1, s=3 reads
            // C:\scan\Q001\Seito003.jpg and writes row 4, column 2.
            try
            {
                
                for (int q = 0; q < int.Parse(NumOfMondai); q++)
                {
                    Qpath = Dpath + "Q" + q.ToString("000") + "\\Seito";
                    for (int s = 0; s < int.Parse(NumOfTouan); s++)
                    {
                        
                        this.ImgPicture.Source = LoadImage(Qpath + s.ToString("000") + ".jpg");
                        // OCR を実行する
                        this.TxtText.Text = await RecognizeAsync((BitmapSource)this.ImgPicture.Source);

                        //書き込み

                        wb.Sheets[1].Cells[s +1, q + 1].Value = TxtText.Text;
                    }
                }
                // Reached only after every cell has been written without an exception.
                MessageBox.Show("(=^・^=)：頑張って仕事をしたにゃ！！", "猫の手");
            }
            catch (Exception ex)
            {
                // Any failure stops the whole run. Cells already written stay in the open workbook,
                // and the message says what stopped it.
                MessageBox.Show("(=^・^=)：途中で止まったにゃ！！\n" + ex.Message, "猫の手");
                return;
            }
        }
    }
}
