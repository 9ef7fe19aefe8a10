using System.Drawing;
using System.Drawing.Text;

/// <summary>
/// Включает ClearType-сглаживание текста для указанного графического объекта на время действия инструкции using.
/// </summary>
public sealed class TextRenderingScope : System.IDisposable {
    Graphics graphics;
    TextRenderingHint savedHint;

    /// <summary>
    /// Создает экземпляр класса с ClearType-сглаживанием для заданного графического объекта.
    /// </summary>
    public TextRenderingScope(Graphics g) {
        graphics = g;
        // The old hint is saved before the change so Dispose can restore whatever the caller had
        // set, not a fixed default.
        savedHint = graphics.TextRenderingHint;
        graphics.TextRenderingHint = TextRenderingHint.ClearTypeGridFit;
    }

	/// <summary>
	/// Возвращает заданному графическому объекту его исходный алгоритм прорисовки.
	/// </summary>
	public void Dispose() {
        graphics.TextRenderingHint = savedHint;
    }
}
