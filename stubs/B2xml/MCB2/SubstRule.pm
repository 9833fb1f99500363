# Placeholder of the XML toolkit folder: the program only checks that this file is there.
