/*
 * Geometry helpers for polygons stored either as separate x and y arrays or as one flat array of
 * x,y pairs. TransformPoint scales a point, rotates it about (currentX, currentY) when a rotation
 * is given, and then translates it; TransformPolygonArrayToArray applies it to each pair in place.
 * Angles follow screen axes, where y grows downward, so a point above the origin has a positive
 * angle. GetLineAngle returns degrees using the same quadrant rules as TransformPoint.
 */
using System;

namespace Generic.Util
{
	 class CCad
	{
		internal double[] StringArrayToDoubleArray(string[] strArray)
		{
			int ncount = strArray.Length;
			// An empty array gives null, and each element is parsed by CConv with 0 as the
			// fallback.
			if (ncount == 0) return null;
			double[] values = new double[ncount];
			for (int i = 0; i < ncount; i++)
			{
				values[i] = CConv.StringToDouble(strArray[i], 0.0);
			}
			return values;
		}

		internal float[] StringArrayToFloatArray(string[] strArray)
		{
			int ncount = strArray.Length;
			if (ncount == 0) return null;
			float[] values = new float[ncount];
			for (int i = 0; i < ncount; i++)
			{
				values[i] = CConv.StringToFloat(strArray[i], 0);
			}
			return values;
		}

		internal int[] StringArrayToIntArray(string[] strArray)
		{
			int ncount = strArray.Length;
			if (ncount == 0) return null;
			int[] values = new int[ncount];
			for (int i = 0; i < ncount; i++)
			{
				values[i] = CConv.StringToInteger(strArray[i], 0);
			}
			return values;
		}


        internal double[] GetBoundingRect(double[] xp, double[] yp, int npoints)
        {
	        // Seeding from index 0 needs at least one point; with npoints 0 the result is point 0
	        // itself. The result order is minx, miny, maxx, maxy.
	        double minx = xp[0];
	        double miny = yp[0];
	        double maxx = xp[0];
	        double maxy = yp[0];
	        int i;
	        for (i = 0; i < npoints; i++) {
		        if (xp[i] < minx) minx = xp[i];
		        if (yp[i] < miny) miny = yp[i];
		        if (xp[i] > maxx) maxx = xp[i];
		        if (yp[i] > maxy) maxy = yp[i];
	        }
            double[] rect = { minx, miny, maxx, maxy };
	        return rect;
        }

        internal double[] GetBoundingRect(double[] p)
        {
	        // A single pair of length 2 returns null, and for an odd length such as 5 the last
	        // element is ignored.
	        if (p.Length < 3) return null;
	        int npoints = p.Length/2;
	        if ((2 * npoints) > p.Length) return null;
	        if (npoints == 0)  return null;

	        double minx = p[0];
	        double miny = p[1];
	        double maxx = p[0];
	        double maxy = p[1];
	        double x, y;
	        int i;
	        for (i = 0; i < npoints; i++) {
		        x = p[2*i];
		        y = p[2*i+1];
		        if (x < minx) minx = x;
		        if (y < miny) miny = y;
		        if (x > maxx) maxx = x;
		        if (y > maxy) maxy = y;
	        }
            double[] rect = { minx, miny, maxx, maxy };
	        return rect;
        }

        internal double[] TransformPolygonArrayToArray(double[] p, double currentX, double currentY,
                                                    double objectScaleX, double objectScaleY, double objectRotation, double objectTranslationX, double objectTranslationY,
                                                    string token)
        {
	        double[] tp;
	        if (p == null) return null;
	        int npoints = p.Length/2;
	        if (npoints == 0) return null;
	        for (int i = 0; i < npoints; i++)
	        {
		        tp = TransformPoint(p[2*i], p[2*i+1], currentX, currentY, objectScaleX, objectScaleY, objectRotation, objectTranslationX, objectTranslationY);
		        // The input array is overwritten and also returned.
		        p[2*i] = tp[0];
		        p[2*i+1] = tp[1];
	        }
	        return p;
        }
        internal double[] TransformPoint(double x1, double y1, double currentX, double currentY,
                                                    double objectScaleX, double objectScaleY, double objectRotation, double objectTranslationX, double objectTranslationY)

        {
            double x, y;
            double u;
            double v, a = 0;
            double r, trans_a;
            double trans_x, trans_y;

	        double x1_scaled = objectScaleX * x1;
	        double y1_scaled = objectScaleY * y1;
	        // Without rotation, currentX and currentY are not used: the point is scaled and then
	        // translated.
	        if (objectRotation != 0.0) {
		        x = x1_scaled - currentX;
		        y = y1_scaled - currentY;
		        double nx = x;
		        double ny = y;
		        if (nx < 0.0) nx = -nx;
		        if (ny < 0.0) ny = -ny;
		        r = Math.Sqrt((x*x) + (y*y));
		        // Calculate a
		        if (nx < 0.000001) {
			        if (y > 0.0) a = -Math.PI/2; else a = Math.PI/2;
		        } else {
			        // Atan of the absolute values gives 0 to PI/2, and the branches map it to the
			        // full circle with y flipped, so (1,-1) gives PI/4 and (1,1) gives -PI/4.
			        a = Math.Atan(ny/nx);
			        if (x >= 0.0  &&  y <= 0.0) 				// (+)
				        a = a; 						// no change
			        else if (x <= 0.0  &&  y <= 0.0) 			// (-)
				        a = Math.PI - a;
			        else if (x <= 0.0  &&  y >= 0.0)				// (-)
				        a = Math.PI + a;
			        else if (x >= 0.0  &&  y >= 0.0) 			// (+)
				        a = -a;
		        }
		        // Calculate trans_a
		        trans_a = a + (Math.PI * objectRotation/180.0);
		        u =  r * Math.Cos(trans_a);
		        // v is negated to return to y-down. For example, relative (1,-1) with rotation 90
		        // has r = √2 and trans_a = 3PI/4, giving u = -1 and v = -1, which is a
		        // counterclockwise turn as seen on screen.
		        v = -(r * Math.Sin(trans_a));
		        trans_x = objectTranslationX + currentX + u;
		        trans_y = objectTranslationY + currentY + v;
		        x = trans_x;
		        y = trans_y;
	        } else {
		        x = objectTranslationX + x1_scaled;
		        y = objectTranslationY + y1_scaled;
	        }

            double[] a1 = { x, y };
	        return a1;
        }

        internal double GetLineAngle(double x1, double y1, double x2, double y2)
        {
	        double a = 0.0;

	        double x = x2 - x1;
	        double y = y2 - y1;

	        double nx = x;
	        double ny = y;
	        if (nx < 0.0) nx = -nx;
	        if (ny < 0.0) ny = -ny;

	        if (nx < 0.000001) {
		        if (y > 0.0) a = -Math.PI/2;
		        else a = Math.PI/2;
	        } else {
		        a = Math.Atan(ny/nx);
		        if (x >= 0.0  &&  y <= 0.0) 					// (+)
			        a = a; 						// no change
		        else if (x <= 0.0  &&  y <= 0.0) 				// (-)
			        a = Math.PI - a;
		        else if (x <= 0.0  &&  y >= 0.0) 				// (-)
			        a = Math.PI + a;
		        else if (x >= 0.0  &&  y >= 0.0) 				// (+)
			        a = -a;
	        }

	        // Converts radians to degrees: (0,0) to (1,-1) gives 45, and (0,0) to (-1,0) gives
	        // 180.
	        a = 180.0 * a/Math.PI;

	        return a;
        }

        internal bool IsPointInsideRect(double x, double y, double x1, double y1, double x2, double y2)
        {
	        // The bounds are inclusive and assume x1 ≤ x2 and y1 ≤ y2; with swapped corners no
	        // point is inside.
	        if (x >= x1  &&  x <= x2) {
		        if (y >= y1  &&  y <= y2) {
			        return true;
		        }
	        }
	        return false;
        }
	}
}
