/*
 * Builds JavaScript source text for canvas drawing helpers and returns each one as a string. Each
 * method assembles one JavaScript function line by line in a StringBuilder and returns the text.
 * The emitted functions call each other by name: drawEffect and drawEffectVertical rely on
 * gradient and brightnessColor, and on isSpecialColor and getColors. Those names are only looked
 * up when a call runs, so their order in the page does not matter as long as all of them are
 * loaded before drawing starts. Every emitted function takes the canvas 2D context as ctx and does
 * nothing when ctx is null.
 */
using System;
using System.Text;

namespace ValvoTra
{
	internal static partial class ModHTML
	{
		/// <summary>
		/// Returns drawBorder(ctx, eingabefeld, w, h), which strokes a two-pixel bevelled frame
		/// whose top-left corner is at the context origin. The frame is eight one-pixel lines: an
		/// outer and an inner line on each side. Tabs and AppendLine only shape the emitted text;
		/// JavaScript ignores that layout.
		/// </summary>
		private static string GetDrawBorderFunction()
		{
			StringBuilder sb = null;
			try
			{
				sb = new StringBuilder();

				sb.AppendLine("function drawBorder(ctx, eingabefeld, w, h){");
				sb.AppendLine("\tif (ctx != null){");
				sb.AppendLine("\t\tvar col1;");
				sb.AppendLine("\t\tvar col2;");
				sb.AppendLine("\t\tvar col3;");
				sb.AppendLine("\t\tvar col4;");
				sb.AppendLine();
				// The comparison is against the string 'true'. A boolean true fails it, because
				// true == 'true' is false in JavaScript, so a boolean true takes the else branch
				// and gets the swapped colours. With 'true', the frame is light on the top and
				// left and dark on the bottom and right. Otherwise the pairs are exchanged and the
				// light and dark sides reverse.
				sb.AppendLine("\t\tif (eingabefeld == 'true'){");
				sb.AppendLine("\t\t\tcol1 = '#F1EFE2';");
				sb.AppendLine("\t\t\tcol2 = '#ACA899';");
				sb.AppendLine("\t\t\tcol3 = '#FFFFFF';");
				sb.AppendLine("\t\t\tcol4 = '#716F64';");
				sb.AppendLine("\t\t}else{");
				sb.AppendLine("\t\t\tcol1 = '#ACA899';");
				sb.AppendLine("\t\t\tcol2 = '#F1EFE2'");
				sb.AppendLine("\t\t\tcol3 = '#716F64';");
				sb.AppendLine("\t\t\tcol4 = '#FFFFFF';");
				sb.AppendLine("\t\t}");
				sb.AppendLine();
				// Moves to pixel centres so that a one-pixel stroke at an integer coordinate
				// covers exactly one pixel column or row instead of blurring across two.
				sb.AppendLine("\t\tctx.translate(0.5, 0.5);");
				sb.AppendLine();
				// Draws the outer left edge first. Later strokes paint over shared corner pixels,
				// so the order of the eight lines decides which colour each corner gets.
				sb.AppendLine("\t\tctx.strokeStyle = col1;");
				sb.AppendLine("\t\tctx.beginPath();");
				sb.AppendLine("\t\tctx.moveTo(0, 0);");
				sb.AppendLine("\t\tctx.lineTo(0, h);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				// The inner left line stops at h-1, so it does not run into the inner bottom line
				// at h-2.
				sb.AppendLine("\t\tctx.strokeStyle = col3;");
				sb.AppendLine("\t\tctx.beginPath();");
				sb.AppendLine("\t\tctx.moveTo(1, 0);");
				sb.AppendLine("\t\tctx.lineTo(1, h-1);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				sb.AppendLine("\t\tctx.strokeStyle = col1;");
				sb.AppendLine("\t\tctx.beginPath();");
				sb.AppendLine("\t\tctx.moveTo(0, 0);");
				sb.AppendLine("\t\tctx.lineTo(w, 0);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				sb.AppendLine("\t\tctx.strokeStyle = col3;");
				sb.AppendLine("\t\tctx.beginPath();");
				sb.AppendLine("\t\tctx.moveTo(1, 1);");
				sb.AppendLine("\t\tctx.lineTo(w, 1);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				// The right side is drawn at w-2 (inner) and w-1 (outer), so a width of w covers
				// columns 0 to w-1.
				sb.AppendLine("\t\tctx.strokeStyle = col2;");
				sb.AppendLine("\t\tctx.beginPath();");
				sb.AppendLine("\t\tctx.moveTo(w-2, 1);");
				sb.AppendLine("\t\tctx.lineTo(w-2, h);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				// This line runs from 0 to h and covers the pixel at (w-1, 0) that the top line
				// painted with col1, so the top-right corner ends up col4.
				sb.AppendLine("\t\tctx.strokeStyle = col4;");
				sb.AppendLine("\t\tctx.beginPath();");
				sb.AppendLine("\t\tctx.moveTo(w-1, 0);");
				sb.AppendLine("\t\tctx.lineTo(w-1, h);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				sb.AppendLine("\t\tctx.strokeStyle = col2;");
				sb.AppendLine("\t\tctx.beginPath();");
				sb.AppendLine("\t\tctx.moveTo(1, h-2);");
				sb.AppendLine("\t\tctx.lineTo(w-2, h-2);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				// The outer bottom is drawn last across the full width and overwrites the
				// bottom-left corner pixel from the col1 left edge. Both bottom corners therefore
				// end up col4.
				sb.AppendLine("\t\tctx.strokeStyle = col4;");
				sb.AppendLine("\t\tctx.beginPath();");
				sb.AppendLine("\t\tctx.moveTo(0, h-1);");
				sb.AppendLine("\t\tctx.lineTo(w, h-1);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				// Undoes the half-pixel shift. The ctx is shared with later drawing, and without
				// this step the offsets would build up by 0.5 on every call.
				sb.AppendLine("\t\tctx.translate(-0.5, -0.5);");
				sb.AppendLine("\t}");
				sb.AppendLine("}");
			}
			catch (Exception)
			{
			}
			return sb.ToString();
		}

		/// <summary>
		/// Returns drawBorder_position, which has the same colours and stroke order as drawBorder
		/// but adds x and y to every coordinate so the frame can sit anywhere on the canvas.
		/// </summary>
		private static string GetDrawBorderFunction_position()
		{
			StringBuilder sb = null;
			try
			{
				sb = new StringBuilder();

				sb.AppendLine("function drawBorder_position(ctx, eingabefeld, x, y, w, h){");
				sb.AppendLine("\tif (ctx != null){");
				sb.AppendLine("\t\tvar col1;");
				sb.AppendLine("\t\tvar col2;");
				sb.AppendLine("\t\tvar col3;");
				sb.AppendLine("\t\tvar col4;");
				sb.AppendLine();
				sb.AppendLine("\t\tif (eingabefeld == 'true'){");
				sb.AppendLine("\t\t\tcol1 = '#F1EFE2';");
				sb.AppendLine("\t\t\tcol2 = '#ACA899';");
				sb.AppendLine("\t\t\tcol3 = '#FFFFFF';");
				sb.AppendLine("\t\t\tcol4 = '#716F64';");
				sb.AppendLine("\t\t}else{");
				sb.AppendLine("\t\t\tcol1 = '#ACA899';");
				sb.AppendLine("\t\t\tcol2 = '#F1EFE2'");
				sb.AppendLine("\t\t\tcol3 = '#716F64';");
				sb.AppendLine("\t\t\tcol4 = '#FFFFFF';");
				sb.AppendLine("\t\t}");
				sb.AppendLine();
				sb.AppendLine("\t\tctx.translate(0.5, 0.5);");
				sb.AppendLine();
				sb.AppendLine("\t\tctx.strokeStyle = col1;");
				sb.AppendLine("\t\tctx.beginPath();");
				// All coordinates are offset by x and y. Example: x=10, y=20, w=50 puts the outer
				// left line at x=10 and the outer right line at x=60.
				sb.AppendLine("\t\tctx.moveTo(x, y);");
				sb.AppendLine("\t\tctx.lineTo(x, y+h);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				sb.AppendLine("\t\tctx.strokeStyle = col3;");
				sb.AppendLine("\t\tctx.beginPath();");
				sb.AppendLine("\t\tctx.moveTo(x+1, y);");
				sb.AppendLine("\t\tctx.lineTo(x+1, y+h-1);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				sb.AppendLine("\t\tctx.strokeStyle = col1;");
				sb.AppendLine("\t\tctx.beginPath();");
				sb.AppendLine("\t\tctx.moveTo(x, y);");
				sb.AppendLine("\t\tctx.lineTo(x+w, y);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				sb.AppendLine("\t\tctx.strokeStyle = col3;");
				sb.AppendLine("\t\tctx.beginPath();");
				sb.AppendLine("\t\tctx.moveTo(x+1, y+1);");
				sb.AppendLine("\t\tctx.lineTo(x+w, y+1);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				sb.AppendLine("\t\tctx.strokeStyle = col2;");
				sb.AppendLine("\t\tctx.beginPath();");
				// The right edges sit at x+w-1 and x+w, not at w-2 and w-1 as in drawBorder, so
				// the same w gives a frame one pixel wider here.
				sb.AppendLine("\t\tctx.moveTo(x+w-1, y+1);");
				sb.AppendLine("\t\tctx.lineTo(x+w-1, y+h);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				sb.AppendLine("\t\tctx.strokeStyle = col4;");
				sb.AppendLine("\t\tctx.beginPath();");
				sb.AppendLine("\t\tctx.moveTo(x+w, y);");
				sb.AppendLine("\t\tctx.lineTo(x+w, y+h);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				sb.AppendLine("\t\tctx.strokeStyle = col2;");
				sb.AppendLine("\t\tctx.beginPath();");
				// Both bottom lines use y+h. The later col4 line covers the full width from x to
				// x+w and so overwrites this col2 stroke.
				sb.AppendLine("\t\tctx.moveTo(x+1, y+h);");
				sb.AppendLine("\t\tctx.lineTo(x+w-2, y+h);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				sb.AppendLine("\t\tctx.strokeStyle = col4;");
				sb.AppendLine("\t\tctx.beginPath();");
				sb.AppendLine("\t\tctx.moveTo(x, y+h);");
				sb.AppendLine("\t\tctx.lineTo(x+w, y+h);");
				sb.AppendLine("\t\tctx.closePath();");
				sb.AppendLine("\t\tctx.stroke();");
				sb.AppendLine();
				// Undoes the half-pixel shift from the start of the function so the caller's ctx
				// transform is left unchanged.
				sb.AppendLine("\t\tctx.translate(-0.5, -0.5);");
				sb.AppendLine("\t}");
				sb.AppendLine("}");
			}
			catch (Exception)
			{
			}
			return sb.ToString();
		}

		/// <summary>
		/// Returns drawEffect, which fills the rectangle (x, y, w, h) with a named shading style.
		/// Each style is built from horizontal gradient bands stacked top to bottom, and each band
		/// is passed to gradient with direction 0.
		/// </summary>
		private static string GetDrawEffectFunction()
		{
			StringBuilder sb = null;
			try
			{
				sb = new StringBuilder();

				// col2 only affects 'metallic_1'. The other styles derive all their shades from
				// col1, either through brightnessColor or through the list that getColors returns.
				sb.AppendLine("function drawEffect(ctx, effect, x, y, w, h, col1, col2){");
				sb.AppendLine("\tif (ctx != null){");
				// Both colours must be seven-character strings that start with '#'. If either
				// check fails, nothing is drawn. An effect name that matches no case also draws
				// nothing, because the switch has no default.
				sb.AppendLine("\t\tif (typeof col1 == 'string' && col1.length == 7 && col1[0] == '#'){");
				sb.AppendLine("\t\t\tif (typeof col2 == 'string' && col2.length == 7 && col2[0] == '#'){");
				sb.AppendLine("\t\t\t\tswitch(effect){");
				sb.AppendLine("\t\t\t\t\tcase 'metallic_1':");
				// Fills the whole area with col1 first, then covers the top third and bottom third
				// with mirrored gradients. The middle third stays plain col1. Example: h=31 gives
				// band height parseInt(10.33)=10 and a lower band starting at
				// y+parseInt(20.67)=y+20.
				sb.AppendLine("\t\t\t\t\t\tctx.fillStyle = col1;");
				sb.AppendLine("\t\t\t\t\t\tctx.fillRect(x, y, w, h);");
				sb.AppendLine("\t\t\t\t\t\tgradient(ctx, x, y, w, parseInt(h/3, 10), col1, brightnessColor(col2, 80), 0);");
				sb.AppendLine("\t\t\t\t\t\tgradient(ctx, x, y + parseInt((h/3*2), 10), w, parseInt(h/3, 10), brightnessColor(col2, 80), col1, 0);");
				sb.AppendLine("\t\t\t\t\t\tbreak;");
				sb.AppendLine();
				// Here there is no solid fill first: the two half-height gradients cover the area
				// themselves. If isSpecialColor is true but getColors gives fewer than four
				// colours, a plain col1 fill is used instead.
				sb.AppendLine("\t\t\t\t\tcase 'metallic_2':");
				sb.AppendLine("\t\t\t\t\t\tif (isSpecialColor(col1)){");
				sb.AppendLine("\t\t\t\t\t\t\tvar colors = getColors(col1, effect);");
				sb.AppendLine("\t\t\t\t\t\t\tif (colors != null && colors.length >= 4){");
				// Entries 0 and 1 of the colour list form the top half and entries 2 and 3 form
				// the bottom half. The bottom half starts at parseInt(h/2), so for h=9 both halves
				// are 4 high and the lower one starts at y+4.
				sb.AppendLine("\t\t\t\t\t\t\t\tgradient(ctx, x, y, w, parseInt(h/2, 10), colors[0], colors[1], 0);");
				sb.AppendLine("\t\t\t\t\t\t\t\tgradient(ctx, x, y + parseInt((h/2), 10), w, parseInt(h/2, 10), colors[2], colors[3], 0);");
				sb.AppendLine("\t\t\t\t\t\t\t}else{");
				sb.AppendLine("\t\t\t\t\t\t\t\tctx.fillStyle = col1;");
				sb.AppendLine("\t\t\t\t\t\t\t\tctx.fillRect(x, y, w, h);");
				sb.AppendLine("\t\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\t}else{");
				// Without a special colour, the shades are scaled copies of col1. Example: col1
				// '#804020' at 150 becomes '#c06030', at 80 it becomes '#663319', and at 70
				// '#592c16'.
				sb.AppendLine("\t\t\t\t\t\t\tgradient(ctx, x, y, w, parseInt(h/2, 10), brightnessColor(col1, 80), brightnessColor(col1, 150), 0);");
				sb.AppendLine("\t\t\t\t\t\t\tgradient(ctx, x, y + parseInt((h/2), 10), w, parseInt(h/2, 10), brightnessColor(col1, 150), brightnessColor(col1, 70), 0);");
				sb.AppendLine("\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\tbreak;");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\tcase 'metallic_3':");
				// The solid fill comes first, so if getColors returns null or an empty list, the
				// area still shows plain col1 and only the gradients are skipped.
				sb.AppendLine("\t\t\t\t\t\tctx.fillStyle = col1;");
				sb.AppendLine("\t\t\t\t\t\tctx.fillRect(x, y, w, h);");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\t\tif (isSpecialColor(col1)){");
				sb.AppendLine("\t\t\t\t\t\t\tvar colors = getColors(col1, effect);");
				sb.AppendLine("\t\t\t\t\t\t\tif (colors != null && colors.length >= 1){");
				sb.AppendLine("\t\t\t\t\t\t\t\tgradient(ctx, x, y, w, parseInt(h/3, 10), col1, colors[0], 0);");
				sb.AppendLine("\t\t\t\t\t\t\t\tgradient(ctx, x, y + parseInt((h/3*2), 10), w, parseInt(h/3, 10), colors[0], col1, 0);");
				sb.AppendLine("\t\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\t}else{");
				// Uses col1 raised to 180 percent for the outer rows of the top and bottom thirds.
				// Channels above 255 are clamped by brightnessColor.
				sb.AppendLine("\t\t\t\t\t\t\tgradient(ctx, x, y, w, parseInt(h/3, 10), col1, brightnessColor(col1, 180), 0);");
				sb.AppendLine("\t\t\t\t\t\t\tgradient(ctx, x, y + parseInt((h/3*2), 10), w, parseInt(h/3, 10), brightnessColor(col1, 180), col1, 0);");
				sb.AppendLine("\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\tbreak;");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\tcase 'metallic_4':");
				// Splits the area into two halves whose gradients mirror each other, so the same
				// shade meets at the middle row.
				sb.AppendLine("\t\t\t\t\t\tctx.fillStyle = col1;");
				sb.AppendLine("\t\t\t\t\t\tctx.fillRect(x, y, w, h);");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\t\tif (isSpecialColor(col1)){");
				sb.AppendLine("\t\t\t\t\t\t\tvar colors = getColors(col1, effect);");
				sb.AppendLine("\t\t\t\t\t\t\tif (colors != null && colors.length >= 1){");
				sb.AppendLine("\t\t\t\t\t\t\t\tgradient(ctx, x, y, w, parseInt(h/2, 10), colors[0], col1, 0);");
				sb.AppendLine("\t\t\t\t\t\t\t\tgradient(ctx, x, y + parseInt((h/2), 10), w, parseInt(h/2, 10), col1, colors[0], 0);");
				sb.AppendLine("\t\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\t}else{");
				// Uses brightness 200 and 60 for the two ends. With col1 '#808080' this gives
				// '#ffffff' (256 clamped to 255) and '#4c4c4c'.
				sb.AppendLine("\t\t\t\t\t\t\tgradient(ctx, x, y, w, parseInt(h/2, 10), brightnessColor(col1, 200), brightnessColor(col1, 60), 0);");
				sb.AppendLine("\t\t\t\t\t\t\tgradient(ctx, x, y + parseInt((h/2), 10), w, parseInt(h/2, 10), brightnessColor(col1, 60), brightnessColor(col1, 200), 0);");
				sb.AppendLine("\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\tbreak;");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\tcase 'glass':");
				// Only the top half gets a gradient over the solid col1 fill. The bottom half
				// stays plain col1.
				sb.AppendLine("\t\t\t\t\t\tctx.fillStyle = col1;");
				sb.AppendLine("\t\t\t\t\t\tctx.fillRect(x, y, w, h);");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\t\tif (isSpecialColor(col1)){");
				sb.AppendLine("\t\t\t\t\t\t\tvar colors = getColors(col1, effect);");
				sb.AppendLine("\t\t\t\t\t\t\tif (colors != null && colors.length >= 1)");
				sb.AppendLine("\t\t\t\t\t\t\t\tgradient(ctx, x, y, w, parseInt(h/2, 10), col1, colors[0], 0);");
				sb.AppendLine("\t\t\t\t\t\t}else{");
				sb.AppendLine("\t\t\t\t\t\t\tgradient(ctx, x, y, w, parseInt(h/2, 10), col1, brightnessColor(col1, 200), 0);");
				sb.AppendLine("\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\tbreak;");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t}");
				sb.AppendLine("\t\t\t}");
				sb.AppendLine("\t\t}");
				sb.AppendLine("\t}");
				sb.AppendLine("}");
			}
			catch (Exception)
			{
			}

			return sb.ToString();
		}

		/// <summary>
		/// Returns drawEffectVertical, which has the same styles and colour choices as drawEffect.
		/// It splits the width instead of the height and passes direction 1 to gradient, so the
		/// bands run left to right.
		/// </summary>
		private static string GetDrawEffectVerticalFunction()
		{
			StringBuilder sb = null;
			try
			{
				sb = new StringBuilder();

				sb.AppendLine("function drawEffectVertical(ctx, effect, x, y, w, h, col1, col2){");
				sb.AppendLine("\tif (ctx != null){");
				sb.AppendLine("\t\tif (typeof col1 == 'string' && col1.length == 7 && col1[0] == '#'){");
				sb.AppendLine("\t\t\tif (typeof col2 == 'string' && col2.length == 7 && col2[0] == '#'){");
				sb.AppendLine("\t\t\t\tswitch(effect){");
				sb.AppendLine("\t\t\t\t\tcase 'metallic_1':");
				sb.AppendLine("\t\t\t\t\t\tctx.fillStyle = col1;");
				sb.AppendLine("\t\t\t\t\t\tctx.fillRect(x, y, w, h);");
				// Here parseInt(w/3) and parseInt(w/3*2) give the column bands. Example: w=30
				// gives bands x..x+10 and x+20..x+30, with plain col1 between them.
				sb.AppendLine("\t\t\t\t\t\tgradient(ctx, x, y, parseInt(w/3, 10), h, col1, brightnessColor(col2, 80), 1);");
				sb.AppendLine("\t\t\t\t\t\tgradient(ctx, x + parseInt((w/3*2), 10), y, parseInt(w/3, 10), h, brightnessColor(col2, 80), col1, 1);");
				sb.AppendLine("\t\t\t\t\t\tbreak;");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\tcase 'metallic_2':");
				sb.AppendLine("\t\t\t\t\t\tif (isSpecialColor(col1)){");
				sb.AppendLine("\t\t\t\t\t\t\tvar colors = getColors(col1, effect);");
				sb.AppendLine("\t\t\t\t\t\t\tif (colors != null && colors.length >= 4){");
				sb.AppendLine("\t\t\t\t\t\t\t\tgradient(ctx, x, y, parseInt(w/2, 10), h, colors[0], colors[1], 1);");
				sb.AppendLine("\t\t\t\t\t\t\t\tgradient(ctx, x + parseInt((w/2), 10), y, parseInt(w/2, 10), h, colors[2], colors[3], 1);");
				sb.AppendLine("\t\t\t\t\t\t\t}else{");
				sb.AppendLine("\t\t\t\t\t\t\t\tctx.fillStyle = col1;");
				sb.AppendLine("\t\t\t\t\t\t\t\tctx.fillRect(x, y, w, h);");
				sb.AppendLine("\t\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\t}else{");
				sb.AppendLine("\t\t\t\t\t\t\tgradient(ctx, x, y, parseInt(w/2, 10), h, brightnessColor(col1, 80), brightnessColor(col1, 150), 1);");
				sb.AppendLine("\t\t\t\t\t\t\tgradient(ctx, x + parseInt((w/2), 10), y, parseInt(w/2, 10), h, brightnessColor(col1, 150), brightnessColor(col1, 70), 1);");
				sb.AppendLine("\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\tbreak;");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\tcase 'metallic_3':");
				sb.AppendLine("\t\t\t\t\t\tctx.fillStyle = col1;");
				sb.AppendLine("\t\t\t\t\t\tctx.fillRect(x, y, w, h);");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\t\tif (isSpecialColor(col1)){");
				sb.AppendLine("\t\t\t\t\t\t\tvar colors = getColors(col1, effect);");
				sb.AppendLine("\t\t\t\t\t\t\tif (colors != null && colors.length >= 1){");
				sb.AppendLine("\t\t\t\t\t\t\t\tgradient(ctx, x, y, parseInt(w/3, 10), h, col1, colors[0], 1);");
				sb.AppendLine("\t\t\t\t\t\t\t\tgradient(ctx, x + parseInt((w/3*2), 10), y, parseInt(w/3, 10), h, colors[0], col1, 1);");
				sb.AppendLine("\t\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\t}else{");
				sb.AppendLine("\t\t\t\t\t\t\tgradient(ctx, x, y, parseInt(w/3, 10), h, col1, brightnessColor(col1, 180), 1);");
				sb.AppendLine("\t\t\t\t\t\t\tgradient(ctx, x + parseInt((w/3*2), 10), y, parseInt(w/3, 10), h, brightnessColor(col1, 180), col1, 1);");
				sb.AppendLine("\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\tbreak;");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\tcase 'metallic_4':");
				sb.AppendLine("\t\t\t\t\t\tctx.fillStyle = col1;");
				sb.AppendLine("\t\t\t\t\t\tctx.fillRect(x, y, w, h);");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\t\tif (isSpecialColor(col1)){");
				sb.AppendLine("\t\t\t\t\t\t\tvar colors = getColors(col1, effect);");
				sb.AppendLine("\t\t\t\t\t\t\tif (colors != null && colors.length >= 1){");
				sb.AppendLine("\t\t\t\t\t\t\t\tgradient(ctx, x, y, parseInt(w/2, 10), h, colors[0], col1, 1);");
				sb.AppendLine("\t\t\t\t\t\t\t\tgradient(ctx, x + parseInt((w/2), 10), y, parseInt(w/2, 10), h, col1, colors[0], 1);");
				sb.AppendLine("\t\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\t}else{");
				sb.AppendLine("\t\t\t\t\t\t\tgradient(ctx, x, y, parseInt(w/2, 10), h, brightnessColor(col1, 200), brightnessColor(col1, 60), 1);");
				sb.AppendLine("\t\t\t\t\t\t\tgradient(ctx, x + parseInt((w/2), 10), y, parseInt(w/2, 10), h, brightnessColor(col1, 60), brightnessColor(col1, 200), 1);");
				sb.AppendLine("\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\tbreak;");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\tcase 'glass':");
				sb.AppendLine("\t\t\t\t\t\tctx.fillStyle = col1;");
				sb.AppendLine("\t\t\t\t\t\tctx.fillRect(x, y, w, h);");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\t\tif (isSpecialColor(col1)){");
				sb.AppendLine("\t\t\t\t\t\t\tvar colors = getColors(col1, effect);");
				sb.AppendLine("\t\t\t\t\t\t\tif (colors != null && colors.length >= 1)");
				sb.AppendLine("\t\t\t\t\t\t\t\tgradient(ctx, x, y, parseInt(w/2, 10), h, col1, colors[0], 1);");
				sb.AppendLine("\t\t\t\t\t\t}else{");
				sb.AppendLine("\t\t\t\t\t\t\tgradient(ctx, x, y, parseInt(w/2, 10), h, col1, brightnessColor(col1, 200), 1);");
				sb.AppendLine("\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\tbreak;");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t}");
				sb.AppendLine("\t\t\t}");
				sb.AppendLine("\t\t}");
				sb.AppendLine("\t}");
				sb.AppendLine("}");
			}
			catch (Exception)
			{
			}
			return sb.ToString();
		}

		/// <summary>
		/// Returns gradient(ctx, x0, y0, w0, h0, col1, col2, richtung), which paints a colour blend
		/// one pixel line at a time. richtung 0 draws horizontal lines stepping down the height,
		/// richtung 1 draws vertical lines stepping across the width, and any other value draws
		/// nothing.
		/// </summary>
		private static string GetGradientFunction()
		{
			StringBuilder sb = null;
			try
			{
				sb = new StringBuilder();

				sb.AppendLine("function gradient(ctx, x0, y0, w0, h0, col1, col2, richtung){");
				sb.AppendLine("\tif (ctx != null){");
				sb.AppendLine("\t\tif (typeof col1 == 'string' && col1.length == 7 && col1[0] == '#'){");
				sb.AppendLine("\t\t\tif (typeof col2 == 'string' && col2.length == 7 && col2[0] == '#'){");
				sb.AppendLine();
				// Equal colours need no blending, so a single fillRect replaces the per-line loop.
				sb.AppendLine("\t\t\t\tif (col1 == col2){");
				sb.AppendLine("\t\t\t\t\tctx.fillStyle = col1;");
				sb.AppendLine("\t\t\t\t\tctx.fillRect(x0, y0, w0, h0);");
				sb.AppendLine("\t\t\t\t}else{");
				sb.AppendLine("\t\t\t\t\tvar red = new Array();");
				sb.AppendLine("\t\t\t\t\tvar green = new Array();");
				sb.AppendLine("\t\t\t\t\tvar blue = new Array();");
				sb.AppendLine("\t\t\t\t\tvar rr = \"00\";");
				sb.AppendLine("\t\t\t\t\tvar gg = \"00\";");
				sb.AppendLine("\t\t\t\t\tvar bb = \"00\";");
				sb.AppendLine();
				// Index 1 holds the channels of col1 and index 0 holds those of col2. Index 3 is
				// the difference col2 minus col1, and index 2 is reused inside the loop for the
				// current line's value.
				sb.AppendLine("\t\t\t\t\tred[1] = parseInt(col1.substring(1, 3), 16);");
				sb.AppendLine("\t\t\t\t\tgreen[1] = parseInt(col1.substring(3, 5), 16);");
				sb.AppendLine("\t\t\t\t\tblue[1] = parseInt(col1.substring(5, 7), 16);");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\tred[0] = parseInt(col2.substring(1, 3), 16);");
				sb.AppendLine("\t\t\t\t\tgreen[0] = parseInt(col2.substring(3, 5), 16);");
				sb.AppendLine("\t\t\t\t\tblue[0] = parseInt(col2.substring(5, 7), 16);");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\tred[3] = red[0] - red[1];");
				sb.AppendLine("\t\t\t\t\tgreen[3] = green[0] - green[1];");
				sb.AppendLine("\t\t\t\t\tblue[3] = blue[0] - blue[1];");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\tvar translated = 'false';");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\tswitch (richtung){");
				sb.AppendLine("\t\t\t\t\t\tcase 0:");
				// Shifts by half a pixel only when y0 is a whole number. A y0 like 10.5 already
				// lands on pixel centres, and shifting it again would blur the lines. The
				// translated flag records the shift so it can be undone later.
				sb.AppendLine("\t\t\t\t\t\t\tif((parseFloat(y0) == parseInt(y0)) && !isNaN(y0)){");
				sb.AppendLine("\t\t\t\t\t\t\t    translated = 'true';");
				sb.AppendLine("\t\t\t\t\t\t\t    ctx.translate(0.5, 0.5);");
				sb.AppendLine("\t\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\t\tif (h0 > 0){");
				// The loop is inclusive, so h0+1 lines are drawn. Line i starts at col2 (i=0) and
				// ends at col1 (i=h0). Example: col1 '#000000', col2 '#ff0000', h0=4 gives red
				// 255, 255-parseInt(63.75)=192, 128, 65, then 0. The h0 > 0 test also prevents
				// division by zero.
				sb.AppendLine("\t\t\t\t\t\t\t\tfor (var i = 0; i <= h0; i++){");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tvar factor = i / h0;");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\t\t\t\t\tred[2] = red[0] - parseInt(red[3] * factor, 10);");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tgreen[2] = green[0] - parseInt(green[3] * factor, 10);");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tblue[2] = blue[0] - parseInt(blue[3] * factor, 10);");
				sb.AppendLine();
				// toString(16) produces no leading zero, so single-digit values are padded. For
				// example, 5 becomes '05', which keeps the colour string at seven characters.
				sb.AppendLine("\t\t\t\t\t\t\t\t\trr = ((red[2].toString(16).length == 1) ? \"0\" + red[2].toString(16) : red[2].toString(16));");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tgg = ((green[2].toString(16).length == 1) ? \"0\" + green[2].toString(16) : green[2].toString(16));");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tbb = ((blue[2].toString(16).length == 1) ? \"0\" + blue[2].toString(16) : blue[2].toString(16));");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\t\t\t\t\tctx.strokeStyle = \"#\" + rr + gg + bb;");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tctx.beginPath();");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tctx.moveTo(x0, y0 + i);");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tctx.lineTo(x0 + w0, y0 + i);");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tctx.closePath();");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tctx.stroke();");
				sb.AppendLine("\t\t\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\t\t}");
				// The shift is undone only when it was applied, so the ctx transform is left as
				// the caller had it, even when h0 is 0 and no line was drawn.
				sb.AppendLine("\t\t\t\t\t\t\tif (translated == 'true'){");
				sb.AppendLine("\t\t\t\t\t\t\t    ctx.translate(-0.5, -0.5);");
				sb.AppendLine("\t\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\t\tbreak;");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\t\tcase 1:");
				// This is the same whole-number test as the row case, but applied to x0, because
				// vertical lines are offset along x.
				sb.AppendLine("\t\t\t\t\t\t\tif((parseFloat(x0) == parseInt(x0)) && !isNaN(x0)){");
				sb.AppendLine("\t\t\t\t\t\t\t    translated = 'true';");
				sb.AppendLine("\t\t\t\t\t\t\t    ctx.translate(0.5, 0.5);");
				sb.AppendLine("\t\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\t\tif (w0 > 0){");
				// Each step draws a full-height vertical line at column x0+i. The blend runs from
				// col2 at the left edge to col1 at column x0+w0.
				sb.AppendLine("\t\t\t\t\t\t\t\tfor (var i = 0; i <= w0; i++){");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tvar factor = i / w0;");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\t\t\t\t\tred[2] = red[0] - parseInt(red[3] * factor, 10);");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tgreen[2] = green[0] - parseInt(green[3] * factor, 10);");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tblue[2] = blue[0] - parseInt(blue[3] * factor, 10);");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\t\t\t\t\trr = ((red[2].toString(16).length == 1) ? \"0\" + red[2].toString(16) : red[2].toString(16));");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tgg = ((green[2].toString(16).length == 1) ? \"0\" + green[2].toString(16) : green[2].toString(16));");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tbb = ((blue[2].toString(16).length == 1) ? \"0\" + blue[2].toString(16) : blue[2].toString(16));");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\t\t\t\t\tctx.strokeStyle = \"#\" + rr + gg + bb;");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tctx.beginPath();");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tctx.moveTo(x0 + i, y0);");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tctx.lineTo(x0 + i, y0 + h0);");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tctx.closePath();");
				sb.AppendLine("\t\t\t\t\t\t\t\t\tctx.stroke();");
				sb.AppendLine("\t\t\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\t\tif (translated == 'true'){");
				sb.AppendLine("\t\t\t\t\t\t\t    ctx.translate(-0.5, -0.5);");
				sb.AppendLine("\t\t\t\t\t\t\t}");
				sb.AppendLine("\t\t\t\t\t\t\tbreak;");
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t\t}");
				sb.AppendLine();
				sb.AppendLine();
				sb.AppendLine("\t\t\t\t}");
				sb.AppendLine("\t\t\t}");
				sb.AppendLine("\t\t}");
				sb.AppendLine("\t}");
				sb.AppendLine("}");
			}
			catch (Exception)
			{
			}
			return sb.ToString();
		}

		/// <summary>
		/// Returns brightnessColor(col, brightness), which scales each channel of a '#rrggbb'
		/// colour by brightness percent. 100 keeps the colour, values below 100 darken it and
		/// values above 100 brighten it.
		/// </summary>
		private static string GetBrightnessColorFunction()
		{
			StringBuilder sb = null;
			try
			{
				sb = new StringBuilder();
				sb.AppendLine("function brightnessColor(col, brightness){");
				sb.AppendLine("\tvar r = 0;");
				sb.AppendLine("\tvar g = 0;");
				sb.AppendLine("\tvar b = 0;");
				sb.AppendLine("\tvar rr = \"00\";");
				sb.AppendLine("\tvar gg = \"00\";");
				sb.AppendLine("\tvar bb = \"00\";");
				sb.AppendLine();
				// If col is not a seven-character string starting with '#', the channel strings
				// keep their "00" defaults and the function returns '#000000'.
				sb.AppendLine("\tif (typeof col == 'string' && col.length == 7 && col[0] == '#'){");
				sb.AppendLine("\t\tr = parseInt(col.substring(1, 3), 16);");
				sb.AppendLine("\t\tg = parseInt(col.substring(3, 5), 16);");
				sb.AppendLine("\t\tb = parseInt(col.substring(5, 7), 16);");
				sb.AppendLine();
				// Example: '#804020' with brightness 150 gives r=192, g=96, b=48, which returns
				// '#c06030'.
				sb.AppendLine("\t\tr *= (brightness / 100);");
				sb.AppendLine("\t\tg *= (brightness / 100);");
				sb.AppendLine("\t\tb *= (brightness / 100);");
				sb.AppendLine();
				// parseInt truncates the scaled values toward zero. For example, 64 at 80 percent
				// is 51.2, which becomes 51.
				sb.AppendLine("\t\tr = parseInt(r, 10);");
				sb.AppendLine("\t\tg = parseInt(g, 10);");
				sb.AppendLine("\t\tb = parseInt(b, 10);");
				sb.AppendLine();
				// Clamps the channels to 0..255 so that large brightness values cannot produce
				// three-digit hex parts. Example: 'c0' (192) at 200 percent is 384, which is
				// clamped to 255 ('ff'). Negative brightness values give channels that are clamped
				// to 0.
				sb.AppendLine("\t\tif (r > 255) r = 255;");
				sb.AppendLine("\t\tif (g > 255) g = 255;");
				sb.AppendLine("\t\tif (b > 255) b = 255;");
				sb.AppendLine("\t\tif (r < 0) r = 0;");
				sb.AppendLine("\t\tif (g < 0) g = 0;");
				sb.AppendLine("\t\tif (b < 0) b = 0;");
				sb.AppendLine();
				// Pads single hex digits to two characters. toString(16) produces lowercase
				// letters, so the result looks like '#c06030' even when the input used uppercase.
				sb.AppendLine("\t\trr = ((r.toString(16).length == 1) ? \"0\" + r.toString(16) : r.toString(16));");
				sb.AppendLine("\t\tgg = ((g.toString(16).length == 1) ? \"0\" + g.toString(16) : g.toString(16));");
				sb.AppendLine("\t\tbb = ((b.toString(16).length == 1) ? \"0\" + b.toString(16) : b.toString(16));");
				sb.AppendLine("\t}");
				sb.AppendLine("\treturn \"#\" + rr + gg + bb;");
				sb.AppendLine("}");
			}
			catch (Exception)
			{
			}
			return sb.ToString();
		}
	}
}
