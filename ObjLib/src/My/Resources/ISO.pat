*SOLID, Solid fill
45, 0, 0, 0, 3.175
*ANSI31, ANSI Iron, Brick, Stone masonry
45, 0, 0, 0, 3.175
*ANSI32, ANSI Steel
45, 0, 0, 0, 9.525
45, 4.49013, 0, 0, 9.525
*ANSI33, ANSI Bronze, Brass, Copper
45, 0, 0, 0, 6.35
45, 4.49013, 0, 0, 6.35, 3.175, -1.5875
*ANSI34, ANSI Plastic, Rubber
45, 0, 0, 0, 19.05
45, 4.49013, 0, 0, 19.05
45, 8.98026, 0, 0, 19.05
45, 13.4704, 0, 0, 19.05
*ANSI35, ANSI Fire brick, Refractory material
45, 0, 0, 0, 6.35
45, 4.49013, 0, 0, 6.35, 7.9375, -1.5875, 0, -1.5875
*ANSI36, ANSI Marble, Slate, Glass
45, 0, 0, 5.55625, 3.175, 7.9375, -1.5875, 0, -1.5875
*ANSI37, ANSI Lead, Zinc, Magnesium, Insulation
45, 0, 0, 0, 3.175
135, 0, 0, 0, 3.175
*ANSI38, ANSI Aluminum
45, 0, 0, 0, 3.175
135, 0, 0, 6.35, 3.175, 7.9375, -4.7625
*ANGLE, Angle steel
0, 0, 0, 0, 6.985, 5.08, -1.905
90, 0, 0, 0, 6.985, 5.08, -1.905
*BRICK, Brick or masonry-type surface
0, 0, 0, 0, 6.35
90, 0, 0, 0, 12.7, 6.35, -6.35
90, 6.35, 0, 0, 12.7, -6.35, 6.35
*CROSS, A series of crosses
0, 0, 0, 6.35, 6.35, 3.175, -9.525
90, 1.5875, -1.5875, 6.35, 6.35, 3.175, -9.525
*DOTS, A series of dots
0, 0, 0, 0.79375, 1.5875, 0, -1.5875
*LINE, Parallel horizontal lines
0, 0, 0, 0, 3.175
*NET, Horizontal / vertical grid
0, 0, 0, 0, 3.175
90, 0, 0, 0, 3.175
*NET3, Network pattern 0-60-120
0, 0, 0, 0, 3.175
60, 0, 0, 0, 3.175
120, 0, 0, 0, 3.175
*SQUARE, Small aligned squares
0, 0, 0, 0, 3.175, 3.175, -3.175
90, 0, 0, 0, 3.175, 3.175, -3.175
