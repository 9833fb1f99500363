# Plain stand-in for mokuji.pl (table of contents pick-up), outside code whose logic can't be had here. Called as
# mokuji.pl input output, it writes its output from its input line by line, unchanged.
open(IN, '<', $ARGV[0]) or die "$ARGV[0]: $!";
open(OUT, '>', $ARGV[1]) or die "$ARGV[1]: $!";
print OUT while <IN>;
close(OUT);
